/*
 * Each test builds a Harness around a shown MainForm, clicks its buttons, and reads its private
 * controls and fields through reflection. Serial input comes from a Receiver pseudo-terminal, and
 * the Virtual Radar Server side is a loopback TcpListener whose accepted client the test reads
 * from. The helpers are used in order: listen opens the listener, connect points the form at it
 * and accepts the form's connection, and read pulls the bytes the form forwards. Message boxes are
 * collected by the Harness timer, so tests check h.Messages in the order the boxes opened.
 */
using System;
using System.IO.Ports;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using System.Windows.Forms;
using Xunit;

namespace briroNex.Tests;

/// <summary>
/// The window's jobs, each driven through its buttons with a pseudo-terminal as the receiver and
/// a listener of the test's own as Virtual Radar Server.
/// </summary>
public class MainFormTests
{
    // ADSB_VEHICLE frames as the receiver sends them: A1B2C3 with every field, A1B2C3 with its
    // altitude alone, and 4CA7E1 at -30 m with no squawk.
    internal const string FullReport = "FE26000101F6C3B2A10000153A1550E7DFC540822E002823E02EFA003F00B0040055414C31323300000001000966";
    /// <summary>
    /// Same ICAO as FullReport, so the window must merge it into that aircraft's existing row
    /// instead of adding a second one.
    /// </summary>
    internal const string AltitudeReport = "FE26010101F6C3B2A100000000000000000020B12E0000000000000002000000000000000000000000000100EDA6";
    /// <summary>
    /// Its ICAO 4CA7E1 sorts ahead of A1B2C3, which is why it takes grid row 0 in the start test.
    /// </summary>
    internal const string OtherAircraft = "FE26020101F6E1A74C0028674715A0C1F1C5D08AFFFF7869D8590CFE1F0000000052595234383231000001009D0C";

    // OtherAircraft as Compressed VRS.
    internal const string OtherAircraftVrs = "22E738034CA7E17F000752595234383231800062BF018C0AE7CC0E426ACDC2C228FC";

    /// <summary>
    /// Returns a started listener that the calling test stops itself at its end.
    /// </summary>
    private static TcpListener listen()
    {
        // Port 0 lets the system pick a free port, which connect reads back from LocalEndpoint.
        TcpListener vrs = new TcpListener(IPAddress.Loopback, 0);
        vrs.Start();
        return vrs;
    }

    /// <summary>
    /// Types the listener's port into the form and clicks Connect, then accepts the form's
    /// connection; the 5-second ReceiveTimeout bounds any blocking read on the returned client.
    /// </summary>
    private static TcpClient connect(Harness h, TcpListener vrs)
    {
        h.Get<TextBox>("portTextBox").Text = ((IPEndPoint)vrs.LocalEndpoint).Port.ToString();
        h.Click("connectButton");
        Assert.True(h.Get<Button>("disconnectButton").Enabled);
        // WaitFor pumps the form's messages until the connection is queued, so AcceptTcpClient
        // does not block the UI thread that the form needs.
        h.WaitFor(vrs.Pending);
        TcpClient source = vrs.AcceptTcpClient();
        source.ReceiveTimeout = 5000;
        return source;
    }

    private static byte[] read(Harness h, TcpClient source, int count)
    {
        // Waiting until all count bytes are buffered lets the single Read below be expected to
        // return exactly count.
        h.WaitFor(() => source.Available >= count);
        byte[] data = new byte[count];
        Assert.Equal(count, source.GetStream().Read(data, 0, count));
        return data;
    }

    [Fact]
    public void OpensListingTheSerialPortsAgainAtEachDropDown()
    {
        using Harness h = new Harness();
        ComboBox ports = h.Get<ComboBox>("comComboBox");
        Assert.Equal("pelviVel Ping", h.Form.Text);
        Assert.Equal(SerialPort.GetPortNames(), ports.Items.Cast<string>());
        // Clearing first proves that opening the drop-down refilled the list itself, rather than
        // the list keeping its startup entries.
        ports.Items.Clear();
        ports.DroppedDown = true;
        Assert.Equal(SerialPort.GetPortNames(), ports.Items.Cast<string>());
    }

    [Fact]
    public void StartShowsOneRowAnAircraftWithItsReportsMerged()
    {
        using Receiver receiver = new Receiver();
        using Harness h = new Harness();
        h.Start(receiver);
        // The other aircraft's frame sits between the two A1B2C3 frames, so the merge must find
        // the earlier row rather than just the last one added.
        receiver.Send(FullReport + OtherAircraft + AltitudeReport);
        TextBox log = h.Get<TextBox>("logTextBox");
        // The altitude-only report logs an empty call sign, and it is the last frame sent, so
        // seeing its line means all three were handled.
        h.WaitFor(() => log.Text.Contains("ADSB_VEHICLE A1B2C3 \r\n"));
        Assert.Contains("ADSB_VEHICLE 4CA7E1 RYR4821", log.Text);
        Assert.Equal(new[] { "4CA7E1", "A1B2C3" }, h.Icaos());
        DataGridViewRow row = h.Get<DataGridView>("aircraftDGV").Rows[1];
        // The altitude comes from the last report, the call sign and squawk stay from the first.
        Assert.Equal("3060", row.Cells[4].Value);
        Assert.Equal("UAL123", row.Cells[8].Value);
        // The squawk is read from the form's SortedList at the same index 1, since rows and list
        // entries follow the same ICAO order.
        Assert.Equal(1200, ((Aircraft)h.Get<System.Collections.SortedList>("aircraftList").GetByIndex(1)).squack);
    }

    [Fact]
    public void StartRefusesAnEmptyNameAndAPortThatDoesNotOpen()
    {
        using Harness h = new Harness();
        ComboBox ports = h.Get<ComboBox>("comComboBox");
        ports.Text = "";
        h.Click("startButton");
        // An empty name is refused before any open is tried; this path fails only when the port is
        // opened, giving the second message.
        ports.Text = "/nonexistent/ttyPING";
        h.Click("startButton");
        Assert.Equal(new[] { "Please enter a serial port Name.", "Unable to connect to serial Port /nonexistent/ttyPING!" }, h.Messages);
        Assert.True(h.Get<Button>("startButton").Enabled);
    }

    [Fact]
    public void StopEndsTheReadingAndStartWorksAgain()
    {
        using Receiver receiver = new Receiver();
        using Harness h = new Harness();
        h.Start(receiver);
        h.Click("stopButton");
        // The reading thread must already have ended when the Stop click returns, checked through
        // the communicator's private thread field.
        Assert.False(Harness.Field<Thread>(h.Get<PingCommunicator>("communicator"), "thread").IsAlive);
        Assert.True(h.Get<Button>("startButton").Enabled);
        // Opening the same device again after Stop and decoding a frame shows a restart works end
        // to end.
        h.Start(receiver);
        receiver.Send(OtherAircraft);
        h.WaitFor(() => h.Icaos().Count == 1);
    }

    [Fact]
    public void ALostReceiverIsReportedAndStartWorksAgain()
    {
        using Harness h = new Harness();
        using (Receiver receiver = new Receiver())
        {
            // Leaving the using block closes both ends of the pseudo-terminal right after Start,
            // which the form reports as a lost serial port.
            h.Start(receiver);
        }
        // The Harness timer reads and closes the resulting box, so waiting on the count is enough.
        h.WaitFor(() => h.Messages.Count == 1);
        Assert.Equal("Connection to serial port was lost.", h.Messages[0]);
        using Receiver again = new Receiver();
        h.Start(again);
        again.Send(FullReport);
        h.WaitFor(() => h.Icaos().Count == 1);
    }

    [Fact]
    public void ClearEmptiesTheLogTheGridAndTheList()
    {
        using Receiver receiver = new Receiver();
        using Harness h = new Harness();
        h.Start(receiver);
        receiver.Send(FullReport);
        h.WaitFor(() => h.Icaos().Count == 1);
        h.Click("clearLogButton");
        Assert.Equal("", h.Get<TextBox>("logTextBox").Text);
        Assert.Empty(h.Icaos());
        Assert.Empty(h.Get<System.Collections.SortedList>("aircraftList"));
    }

    [Fact]
    public void ConnectForwardsEachReportAsCompressedVrs()
    {
        TcpListener vrs = listen();
        using Receiver receiver = new Receiver();
        using Harness h = new Harness();
        using TcpClient source = connect(h, vrs);
        // Connecting before Start puts the forwarding in place before the report arrives.
        h.Start(receiver);
        receiver.Send(OtherAircraft);
        // Two hex digits per byte, so the expected message is OtherAircraftVrs.Length / 2 bytes
        // long.
        Assert.Equal(Harness.Bytes(OtherAircraftVrs), read(h, source, OtherAircraftVrs.Length / 2));
        vrs.Stop();
    }

    [Fact]
    public void ConnectRefusesBadPortNumbersAndAMissingServer()
    {
        TcpListener closed = listen();
        string closedPort = ((IPEndPoint)closed.LocalEndpoint).Port.ToString();
        // Stopping the listener right after it got a port leaves a loopback port that refuses
        // connections.
        closed.Stop();
        using Harness h = new Harness();
        // Non-digits, zero and the refused port, in that order, give the three messages below, and
        // none of them connects.
        foreach (string port in new[] { "20x", "0", closedPort })
        {
            h.Get<TextBox>("portTextBox").Text = port;
            h.Click("connectButton");
        }
        Assert.Equal(new[] { "Please enter digits 0 - 9.", "Please enter a port number between 1 and 65535.", "Unable to connect to Virtual Radar Server." }, h.Messages);
        Assert.True(h.Get<Button>("connectButton").Enabled);
    }

    [Fact]
    public void DisconnectAndALostServerEndTheForwardingAndConnectWorksAgain()
    {
        TcpListener vrs = listen();
        using Receiver receiver = new Receiver();
        using Harness h = new Harness();
        h.Start(receiver);
        using (TcpClient source = connect(h, vrs))
        {
            h.Click("disconnectButton");
            // A read returning 0 shows that Disconnect closed the form's end of the socket.
            Assert.Equal(0, source.GetStream().Read(new byte[1], 0, 1));
        }
        // Disposing the accepted client at once leaves the form holding a connection whose peer is
        // gone.
        using (TcpClient source = connect(h, vrs))
        {
        }
        // Reports go on until a write fails.
        h.WaitFor(() =>
        {
            // A new frame each pass gives the form another write to try, since the first writes
            // after the peer closes can still succeed.
            receiver.Send(OtherAircraft);
            return h.Messages.Count == 1;
        });
        Assert.Equal("Connection to Virtual Radar Server was lost.", h.Messages[0]);
        using TcpClient again = connect(h, vrs);
        receiver.Send(OtherAircraft);
        Assert.Equal(Harness.Bytes(OtherAircraftVrs), read(h, again, OtherAircraftVrs.Length / 2));
        vrs.Stop();
    }

    [Fact]
    public void SendDataQueuesItsSyntheticAircraftWhileConnected()
    {
        TcpListener vrs = listen();
        using Harness h = new Harness();
        using TcpClient source = connect(h, vrs);
        // The handler is private, so it is invoked through reflection with a null sender.
        typeof(MainForm).GetMethod("sendDataButton_Click", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic)!
            .Invoke(h.Form, new object?[] { null, EventArgs.Empty });
        byte[] first = read(h, source, 1);
        // The first byte is one message's length, shared by all 100, so the rest is 100 lengths
        // less that byte; in rest, message i's type and ICAO start at first[0] * i + 2, one less
        // than their offset of 3 in the stream.
        byte[] rest = read(h, source, first[0] * 100 - 1);
        // 100 messages for ICAO 123456, each with its position, speed and call sign.
        Assert.All(Enumerable.Range(0, 100), i => Assert.Equal(new byte[] { 3, 0x12, 0x34, 0x56 }, rest.Skip(first[0] * i + 2).Take(4)));
        vrs.Stop();
    }

    [Fact]
    public void ClosingTheWindowEndsTheReadingAndSendingThreads()
    {
        TcpListener vrs = listen();
        using Receiver receiver = new Receiver();
        using Harness h = new Harness();
        using TcpClient source = connect(h, vrs);
        h.Start(receiver);
        // Close must end both the reading and the sending thread before it returns, checked
        // through their private thread fields.
        h.Form.Close();
        Assert.False(Harness.Field<Thread>(h.Get<PingCommunicator>("communicator"), "thread").IsAlive);
        Assert.False(Harness.Field<Thread>(h.Get<VRSReceiver>("vrsReceiver"), "thread").IsAlive);
        vrs.Stop();
    }
}
