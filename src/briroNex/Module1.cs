using System;
using System.Collections.Generic;
using System.Text;
using briroNex;

/// <summary>
/// The program's free functions: the Compressed VRS encoding and the CRC both wire formats use.
/// </summary>
internal static class Module1
{
    /// <summary>
    /// Builds one Compressed VRS message carrying the aircraft's valid fields, or returns null
    /// where its ICAO does not fit the format's 24 bits.
    /// </summary>
    public static byte[]? formatCompressedVRSFromAircraft(Aircraft aircraft)
    {
        if (aircraft.ICAO > 0xFFFFFF)
        {
            return null;
        }

        // Transmission type: airborne position, airborne velocity, surveillance altitude, else
        // identification, after the richest part the report carries.
        byte transmissionType = (byte)(aircraft.validLatLog ? 3 : aircraft.validVelocity ? 4 : aircraft.validAltitude ? 5 : 1);
        // Length and checksum (bytes 0-2) and the field flags (bytes 7-8) are filled in last.
        List<byte> message = new List<byte> { 0, 0, 0, transmissionType, (byte)(aircraft.ICAO >> 16), (byte)(aircraft.ICAO >> 8), (byte)aircraft.ICAO, 0, 0 };
        ushort fields = 0;

        if (aircraft.validCallsign)
        {
            fields |= 0x0001;
            byte[] callSign = Encoding.ASCII.GetBytes(aircraft.callSign);
            message.Add((byte)callSign.Length);
            message.AddRange(callSign);
        }

        if (aircraft.validAltitude)
        {
            // Feet in three bytes, high first, as sign and magnitude.
            fields |= 0x0002;
            int feet = (int)Math.Round(aircraft.altitude / 304.8);
            int altitude = feet < 0 ? 0x800000 | -feet : feet;
            message.AddRange(new byte[] { (byte)(altitude >> 16), (byte)(altitude >> 8), (byte)altitude });
        }

        if (aircraft.validVelocity)
        {
            // Knots from cm/s.
            fields |= 0x0004;
            message.AddRange(BitConverter.GetBytes((short)Math.Round(aircraft.horVelocity * 0.0194384)));
        }

        if (aircraft.validHeading)
        {
            // Tenths of a degree from hundredths.
            fields |= 0x0008;
            message.AddRange(BitConverter.GetBytes((short)Math.Round(aircraft.heading / 10.0)));
        }

        if (aircraft.validLatLog)
        {
            fields |= 0x0010 | 0x0020;
            message.AddRange(BitConverter.GetBytes((float)(aircraft.latitude / 10000000.0)));
            message.AddRange(BitConverter.GetBytes((float)(aircraft.longitude / 10000000.0)));
        }

        if (aircraft.validVelocity)
        {
            // Feet per minute from cm/s.
            fields |= 0x0040;
            message.AddRange(BitConverter.GetBytes((short)Math.Round(aircraft.verVelocity * 1.9685)));
        }

        // 0xFFFF is the Aircraft's "no squawk".
        if (aircraft.squack != 0xFFFF)
        {
            fields |= 0x0080;
            message.AddRange(BitConverter.GetBytes(aircraft.squack));
        }

        byte[] data = message.ToArray();
        data[0] = (byte)data.Length;
        data[7] = (byte)fields;
        data[8] = (byte)(fields >> 8);
        // CRC-16/ARC over the transmission type to the end.
        ushort crc = crc16(0, 0xA001, data, 3, data.Length - 3);
        data[1] = (byte)crc;
        data[2] = (byte)(crc >> 8);
        return data;
    }

    /// <summary>
    /// Continues a reflected CRC-16 with the given polynomial over count bytes of data from offset.
    /// </summary>
    public static ushort crc16(ushort crc, ushort polynomial, byte[] data, int offset, int count)
    {
        for (int i = offset; i < offset + count; i++)
        {
            crc ^= data[i];
            for (int bit = 0; bit < 8; bit++)
            {
                crc = (crc & 1) != 0 ? (ushort)((crc >> 1) ^ polynomial) : (ushort)(crc >> 1);
            }
        }

        return crc;
    }
}
