/*
 * Tests decoding and encoding without the window. decode feeds each hex chunk, in order, to one
 * PingCommunicator's processData and collects every aircraft passed to aircraftMessageDelegate, so
 * a frame split across calls must be held in the communicator between them. The encoding test
 * calls Module1.formatCompressedVRSFromAircraft directly.
 */
using System.Collections.Generic;
using System.Linq;
using Xunit;

namespace briroNex.Tests;

/// <summary>
/// The rules the jobs rest on: decoding the receiver's frames, and the Compressed VRS encoding.
/// </summary>
public class WireFormatTests
{
    private static List<Aircraft> decode(params string[] reads)
    {
        List<Aircraft> decoded = new List<Aircraft>();
        PingCommunicator communicator = new PingCommunicator();
        communicator.aircraftMessageDelegate = decoded.Add;
        foreach (string read in reads)
        {
            byte[] data = Harness.Bytes(read);
            communicator.processData(data, data.Length);
        }
        return decoded;
    }

    [Fact]
    public void FramesWithABadChecksumOrAnotherMessageIdArePassedOver()
    {
        // A valid frame of another message id, which must yield no aircraft.
        const string heartbeat = "FE0903010100000000001B08000403C1B7";
        // One payload bit changed in the first report.
        string corrupt = MainFormTests.FullReport.Substring(0, 20) + "1" + MainFormTests.FullReport.Substring(21);
        // Single() shows that the heartbeat and the corrupted report yield nothing, and that
        // decoding still finds the frame after them.
        Aircraft aircraft = decode(heartbeat + corrupt + MainFormTests.OtherAircraft).Single();
        Assert.Equal(0x4CA7E1u, aircraft.ICAO);
        Assert.True(aircraft.validLatLog && aircraft.validAltitude && aircraft.validHeading && aircraft.validVelocity && aircraft.validCallsign);
        // -30000 is the -30 m altitude in millimetres, and 0xFFFF is the value meaning no squawk.
        Assert.Equal(new object[] { 357001000, -974012000, -30000, (ushort)27000, (ushort)23000, (short)-500, "RYR4821", (ushort)0xFFFF },
            new object[] { aircraft.latitude, aircraft.longitude, aircraft.altitude, aircraft.heading, aircraft.horVelocity, aircraft.verVelocity, aircraft.callSign, aircraft.squack });
    }

    [Fact]
    public void AFrameSplitAcrossReadsIsDecodedOnceWhole()
    {
        // The first read ends mid-frame and the empty read adds nothing; the third completes that
        // frame and carries a whole second one.
        List<Aircraft> decoded = decode(MainFormTests.FullReport.Substring(0, 30), "", MainFormTests.FullReport.Substring(30) + MainFormTests.AltitudeReport);
        Assert.Equal(2, decoded.Count);
        Assert.Equal(("UAL123", (ushort)1200), (decoded[0].callSign, decoded[0].squack));
        Assert.Equal((false, true, false, 3060000), (decoded[1].validLatLog, decoded[1].validAltitude, decoded[1].validCallsign, decoded[1].altitude));
    }

    [Fact]
    public void CompressedVrsCarriesJustTheValidFieldsAndNothingPast24Bits()
    {
        // Altitude and squawk alone: a surveillance altitude message with fields 0x0082.
        Aircraft aircraft = new Aircraft { ICAO = 0xA1B2C3, altitude = 3048000, validAltitude = true, squack = 1200, callSign = "UAL123", heading = 9000 };
        // 3048000 / 304.8 gives 10000 feet, sent as 00 27 10; squawk 1200 is 0x04B0, sent low byte
        // first as B0 04; the fields 0x0082 are sent as 82 00; and the heading and call sign are
        // left out because they are not flagged valid.
        Assert.Equal(Harness.Bytes("0EFB1305A1B2C38200002710B004"), Module1.formatCompressedVRSFromAircraft(aircraft));
        // One past 24 bits makes the encoder return null.
        aircraft.ICAO = 0x1000000;
        Assert.Null(Module1.formatCompressedVRSFromAircraft(aircraft));
    }
}
