/*
 * Reads MAVLink 1 bytes from a serial port at 57600 baud, 8N1, on a background thread named
 * PingDataThread. It cuts the bytes into frames and decodes each ADSB_VEHICLE message into an
 * Aircraft, which it hands to the delegates. startCommunication opens the port and starts the
 * thread, and stopCommunication sets shouldCancelThread, joins the thread and closes the port. The
 * thread can also end itself on a lost port, clearing isConnected and raising disconnectDelegate.
 * The received buffer is not locked, so processData is meant to run from the reading thread only;
 * the delegates are therefore called on that thread.
 */
using System;
using System.Collections.Generic;
using System.IO.Ports;
using System.Text;
using System.Threading;

namespace briroNex;

internal class PingCommunicator : IDisposable
{
    public DataMessageDelegate? dataMessageDelegate;
    public AircraftMessageDelegate? aircraftMessageDelegate;
    public PingCommunicatorDisconnectDelegate? disconnectDelegate;

    private SerialPort? serialPort;
    private string portName = "";

    private bool isConnected;
    private bool shouldCancelThread;
    private bool disconnectDetected;

    private ThreadStart threadDelegate;
    private Thread? thread;

    // MAVLink 1 frame: 0xFE, payload length, sequence, system id, component id, message id,
    // payload, then the checksum, low byte first.
    private const byte FRAME_START = 0xFE;
    private const int FRAME_HEADER_LENGTH = 6;
    private const byte ADSB_VEHICLE_ID = 246;
    private const byte ADSB_VEHICLE_LENGTH = 38;
    private const byte ADSB_VEHICLE_CRC_EXTRA = 184;

    // Bytes read but not yet made into a frame.
    private readonly List<byte> received = new List<byte>();

    public PingCommunicator()
    {
        this.isConnected = false;
        shouldCancelThread = false;
        disconnectDetected = false;

        threadDelegate = getAndProcessDataThreadMain;
    }

    protected virtual void Dispose(bool disposing)
    {
        if (disposing)
        {
            stopCommunication();
        }
    }

    /// <summary>
    /// Returns true at once if a session is already open; any failure while opening leaves the
    /// object disconnected and returns false.
    /// </summary>
    public bool startCommunication(string serialPortName)
    {
        if (isConnected)
        {
            return true;
        }

        try
        {
            portName = serialPortName;
            serialPort = new SerialPort(serialPortName, 57600, Parity.None, 8, StopBits.One);
            serialPort.Open();
            serialPort.DiscardInBuffer();
            serialPort.DiscardOutBuffer();
            serialPort.Close();
            serialPort.Open();
            // The 300 ms timeout makes Read throw TimeoutException regularly, so the loop rechecks
            // shouldCancelThread and stopCommunication's Join does not wait on a blocked read.
            serialPort.BaseStream.ReadTimeout = 300;
            this.isConnected = true;
            disconnectDetected = true;

            shouldCancelThread = false;
            thread = new Thread(threadDelegate);
            thread.Name = "PingDataThread";
            thread.Start();
        }
        catch (Exception)
        {
            this.portName = "";
            serialPort = null;
            this.isConnected = false;
            disconnectDetected = true;
        }

        return isConnected;
    }

    public bool stopCommunication()
    {
        if (this.isConnected)
        {
            if (!shouldCancelThread)
            {
                shouldCancelThread = true;
                // Join waits for the thread to see the flag, at most about one read timeout plus
                // the processing of the last read.
                thread?.Join();
            }

            // When the thread has already ended on a disconnect, isConnected is false and this
            // block is skipped.
            this.isConnected = false;
            serialPort?.Close();
            serialPort = null;
        }

        return true;
    }

    /// <summary>
    /// Reads the port until stopCommunication cancels it. A read that fails, or ends with no byte
    /// rather than timing out, means the receiver is gone: the port is closed so that
    /// startCommunication opens it again, and the disconnect is reported.
    /// </summary>
    private void getAndProcessDataThreadMain()
    {
        // Each read passes up to 512 bytes to processData; frames may be split across reads.
        byte[] buffer = new byte[512];
        // Drops partial bytes left from an earlier session.
        received.Clear();
        while (!shouldCancelThread)
        {
            int count;
            try
            {
                // serialPort is set before the thread starts and is only cleared by this thread or
                // after Join.
                count = serialPort!.BaseStream.Read(buffer, 0, buffer.Length);
            }
            catch (TimeoutException)
            {
                continue;
            }
            catch (Exception)
            {
                count = 0;
            }

            if (count == 0)
            {
                this.isConnected = false;
                disconnectDetected = true;
                serialPort?.Close();
                serialPort = null;
                sendDisconnectMessage();
                return;
            }

            processData(buffer, count);
        }
    }

    /// <summary>
    /// Takes bytes as read from the port and decodes each whole ADSB_VEHICLE frame they complete;
    /// frames of other messages are passed over by their length, and bytes that make no valid
    /// frame one by one.
    /// </summary>
    internal void processData(byte[] data, int count)
    {
        received.AddRange(new ArraySegment<byte>(data, 0, count));
        while (true)
        {
            // Everything before the first 0xFE is discarded; with no 0xFE in the buffer, the whole
            // buffer is.
            int start = received.IndexOf(FRAME_START);
            received.RemoveRange(0, start < 0 ? received.Count : start);
            // A frame needs its header, payload and 2 checksum bytes; an ADSB_VEHICLE frame needs
            // 6 + 38 + 2 = 46 bytes. Shorter data stays buffered for the next read.
            if (received.Count < FRAME_HEADER_LENGTH || received.Count < FRAME_HEADER_LENGTH + received[1] + 2)
            {
                return;
            }

            int payloadLength = received[1];
            byte[] frame = received.GetRange(0, FRAME_HEADER_LENGTH + payloadLength + 2).ToArray();
            // Other message ids are skipped whole by their declared length, without checking their
            // checksum.
            if (frame[5] != ADSB_VEHICLE_ID)
            {
                received.RemoveRange(0, frame.Length);
                continue;
            }

            // X.25 checksum from the payload length to the end of the payload, then CRC_EXTRA.
            ushort crc = Module1.crc16(0xFFFF, 0x8408, frame, 1, FRAME_HEADER_LENGTH - 1 + payloadLength);
            crc = Module1.crc16(crc, 0x8408, new byte[] { ADSB_VEHICLE_CRC_EXTRA }, 0, 1);
            // On a wrong length or checksum only the leading 0xFE is dropped, so a real frame
            // starting inside the rejected bytes is still found on the next pass.
            if (payloadLength != ADSB_VEHICLE_LENGTH || crc != BitConverter.ToUInt16(frame, frame.Length - 2))
            {
                received.RemoveAt(0);
                continue;
            }

            received.RemoveRange(0, frame.Length);
            Aircraft aircraft = aircraftFromPayload(frame, FRAME_HEADER_LENGTH);
            // ICAO is written as six hex digits, so 0xABC gives "000ABC".
            sendDataMessage(string.Format("ADSB_VEHICLE {0:X6} {1}\r\n", aircraft.ICAO, aircraft.callSign));
            sendAircraftMessage(aircraft);
        }
    }

    /// <summary>
    /// Reads an ADSB_VEHICLE payload, little-endian, that starts at offset p of the frame.
    /// </summary>
    private static Aircraft aircraftFromPayload(byte[] frame, int p)
    {
        // Payload layout: ICAO 0, latitude 4, longitude 8, altitude 12, heading 16, horizontal
        // velocity 18, vertical velocity 20, flags 22, squawk 24, altitude type 26, callsign 27 to
        // 35, emitter 36, tslc 37; 38 bytes in all.
        ushort flags = BitConverter.ToUInt16(frame, p + 22);
        Aircraft aircraft = new Aircraft();
        aircraft.ICAO = BitConverter.ToUInt32(frame, p);
        aircraft.latitude = BitConverter.ToInt32(frame, p + 4);
        aircraft.longitude = BitConverter.ToInt32(frame, p + 8);
        aircraft.validLatLog = (flags & 0x01) != 0;
        aircraft.altitude = BitConverter.ToInt32(frame, p + 12);
        // Byte values beyond the enum's members are cast through unchanged.
        aircraft.altitudeType = (Aircraft.AltitudeType)frame[p + 26];
        aircraft.validAltitude = (flags & 0x02) != 0;
        aircraft.heading = BitConverter.ToUInt16(frame, p + 16);
        aircraft.validHeading = (flags & 0x04) != 0;
        aircraft.horVelocity = BitConverter.ToUInt16(frame, p + 18);
        aircraft.verVelocity = BitConverter.ToInt16(frame, p + 20);
        aircraft.validVelocity = (flags & 0x08) != 0;
        // The 9 callsign bytes lose trailing NULs and spaces, so "ABC12\0\0\0\0" becomes "ABC12".
        aircraft.callSign = Encoding.ASCII.GetString(frame, p + 27, 9).TrimEnd('\0', ' ');
        aircraft.emitterType = (Aircraft.EmitterType)frame[p + 36];
        aircraft.validCallsign = (flags & 0x10) != 0;
        // Without flag 0x20 the squawk stays 0xFFFF, which makes updateAircraft keep the stored
        // one.
        if ((flags & 0x20) != 0)
        {
            aircraft.squack = BitConverter.ToUInt16(frame, p + 24);
        }
        aircraft.tslc = frame[p + 37];
        return aircraft;
    }

    public string getPortName()
    {
        return portName;
    }

    private void sendDataMessage(string dataMessage)
    {
        if (this.dataMessageDelegate != null)
        {
            this.dataMessageDelegate(dataMessage);
        }
    }

    private void sendAircraftMessage(Aircraft aircraft)
    {
        if (this.aircraftMessageDelegate != null)
        {
            this.aircraftMessageDelegate(aircraft);
        }
    }

    private void sendDisconnectMessage()
    {
        if (this.disconnectDelegate != null)
        {
            this.disconnectDelegate();
        }
    }

    public void Dispose()
    {
        Dispose(true);
        GC.SuppressFinalize(this);
    }
}
