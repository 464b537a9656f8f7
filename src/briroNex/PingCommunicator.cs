using System;
using System.IO.Ports;
using System.Threading;

namespace briroNex;

internal partial class PingCommunicator : IDisposable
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

    public PingCommunicator()
    {
        this.isConnected = false;
        shouldCancelThread = false;
        disconnectDetected = false;

        // The data thread is created anew by each startCommunication call, reusing this one
        // delegate.
        threadDelegate = getAndProcessDataThreadMain;
    }

    protected virtual void Dispose(bool disposing)
    {
        if (disposing)
        {
            stopCommunication();
        }
    }

    public bool startCommunication(string serialPortName)
    {
        // A second start while connected is a no-op and keeps the existing port.
        if (isConnected)
        {
            return true;
        }

        try
        {
            portName = serialPortName;
            // Fixed at 57600 baud, 8 data bits, no parity, one stop bit.
            serialPort = new SerialPort(serialPortName, 57600, Parity.None, 8, StopBits.One);
            // Open, flush both buffers, then close and reopen, so the thread starts with no stale
            // bytes left from before the connection.
            serialPort.Open();
            serialPort.DiscardInBuffer();
            serialPort.DiscardOutBuffer();
            serialPort.Close();
            serialPort.Open();
            // A 300 ms read timeout keeps reads from blocking forever, so the thread can notice
            // shouldCancelThread.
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
            // On any failure to open, the port name and port are cleared and false is returned.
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
            // Cancellation is signalled once and the caller blocks until the data thread exits,
            // before the port is closed under it.
            if (!shouldCancelThread)
            {
                shouldCancelThread = true;
                thread?.Join();
            }

            this.isConnected = false;
            serialPort?.Close();
            serialPort = null;
        }

        return true;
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
