/*
 * Links a serial-port PingCommunicator and a VRSReceiver to a Windows Forms window. Both objects
 * call back on their own threads, so every callback here first re-posts itself to the UI thread
 * with BeginInvoke. Each aircraft report is merged into aircraftList, which is keyed by
 * AircraftComparator, and the grid is rebuilt from that list. The report is then queued to the
 * receiver. The Start/Stop and Connect/Disconnect buttons are enabled in pairs to show the state
 * of each link.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Net.Sockets;
using System.Windows.Forms;

namespace briroNex
{
    public partial class MainForm : Form
    {
        /// <summary>
        /// Delegate type that lets receivedDisconnect post itself back onto the UI thread.
        /// </summary>
        private delegate void ReceivedDisconnectDelegate();

        /// <summary>
        /// Delegate type that lets receivedPingDisconnect post itself back onto the UI thread.
        /// </summary>
        private delegate void ReceivedPingDisconnectDelegate();

        /// <summary>
        /// Test-data counter that cycles through 0, 1, 2 and is added to the base test ICAO
        /// address.
        /// </summary>
        private static int testIcaoOffset;

        /// <summary>
        /// Test-data counter that cycles through 0..9 and shifts the test position on each click.
        /// </summary>
        private static int testPositionIndex;

        /// <summary>
        /// Test heading in hundredths of a degree; it steps by 2000 and wraps at 36000.
        /// </summary>
        private static uint testHeading;

        /// <summary>
        /// Holds one entry per aircraft, with the same Aircraft object as both key and value.
        /// Lookups go through AircraftComparator, so a new report finds the stored entry that the
        /// comparator ranks as equal. The initial capacity is 10.
        /// </summary>
        private SortedList aircraftList;

        private PingCommunicator communicator;

        private VRSReceiver vrsReceiver;

        private TcpListener tcpListener;
        /// <summary>
        /// Builds the communicator and receiver before InitializeComponent and wires their
        /// callbacks after it, so the controls those callbacks touch already exist.
        /// </summary>
        public MainForm()
        {
            this.aircraftList = new SortedList(new AircraftComparator(), 10);
            this.communicator = new PingCommunicator();
            this.vrsReceiver = new VRSReceiver();
            this.InitializeComponent();
            this.communicator.dataMessageDelegate = new DataMessageDelegate(this.addLogMessage);
            this.communicator.aircraftMessageDelegate = new AircraftMessageDelegate(this.processAircraft);
            this.communicator.disconnectDelegate = new PingCommunicatorDisconnectDelegate(this.receivedPingDisconnect);
            this.vrsReceiver.disconnectDelegate = new VRSReceiverDisconnectDelegate(this.receivedDisconnect);
            this.refreshSerialPortList();
            // With no serial ports found, the box stays empty, and Start then shows the empty-name
            // message.
            if (this.comComboBox.Items.Count != 0)
            {
                this.comComboBox.Text = this.comComboBox.Items[0].ToString();
            }
        }

        /// <summary>
        /// Appends text to the log from any thread. An off-thread call is queued with BeginInvoke,
        /// so the caller does not wait. The caret is then moved to the end so the newest line stays
        /// visible.
        /// </summary>
        private void addLogMessage(string message)
        {
            if (this.logTextBox.InvokeRequired)
            {
                this.logTextBox.BeginInvoke(new SetTextDelegate(this.addLogMessage), new object[] { message });
            }
            else
            {
                // Keeps the box bounded: at 5001 characters the whole log is wiped first, so
                // afterwards only the new message remains.
                if (this.logTextBox.Text.Length > 5000)
                {
                    this.logTextBox.Text = "";
                }
                this.logTextBox.Text += message;
                this.logTextBox.SelectionStart = this.logTextBox.Text.Length;
                this.logTextBox.ScrollToCaret();
            }
        }

        private void clearLog()
        {
            if (this.logTextBox.InvokeRequired)
            {
                // Uses a blocking Invoke, unlike the BeginInvoke used in addLogMessage, so on
                // return the log is already empty.
                this.Invoke(new ClearLogDelegate(this.clearLog));
            }
            else
            {
                this.logTextBox.Text = "";
            }
        }

        /// <summary>
        /// Turns one Aircraft into a grid row and returns null for null input. Scaled integers
        /// become display units: latitude 356128210 / 10000000.0 gives 35.612821, heading 2000 /
        /// 100.0 gives 20, and velocity 50000 / 100.0 gives 500. Fields whose valid flag is false
        /// show an empty string.
        /// </summary>
        private DataGridViewRow rowStringFromAircraft(Aircraft aircraft)
        {
            if (aircraft == null)
            {
                return null;
            }
            DataGridViewRow result = new DataGridViewRow();
            // Creating the cells from the grid gives the row one cell per column, so indexes 0..9
            // follow the column order set up in the designer.
            result.CreateCells(this.aircraftDGV);
            result.Cells[0].Value = "ADB";
            // Shows the address in uppercase hex without a prefix, for example 0x123456 becomes
            // "123456".
            result.Cells[1].Value = string.Format("{0:X}", aircraft.ICAO);
            if (aircraft.validLatLog && aircraft.oldLatLog)
            {
                result.Cells[2].Style.ForeColor = Color.Red;
                result.Cells[3].Style.ForeColor = Color.Red;
            }
            else
            {
                result.Cells[2].Style.ForeColor = Color.Black;
                result.Cells[3].Style.ForeColor = Color.Black;
            }
            if (aircraft.validLatLog)
            {
                result.Cells[2].Value = string.Format("{0}", aircraft.latitude / 10000000.0);
            }
            else
            {
                result.Cells[2].Value = "";
            }
            if (aircraft.validLatLog)
            {
                result.Cells[3].Value = string.Format("{0}", aircraft.longitude / 10000000.0);
            }
            else
            {
                result.Cells[3].Value = "";
            }
            if (aircraft.validAltitude)
            {
                result.Cells[4].Value = string.Format("{0}", aircraft.altitude / 1000.0);
            }
            else
            {
                result.Cells[4].Value = "";
            }
            if (aircraft.validHeading)
            {
                result.Cells[5].Value = string.Format("{0}", aircraft.heading / 100.0);
            }
            else
            {
                result.Cells[5].Value = "";
            }
            if (aircraft.validVelocity)
            {
                result.Cells[6].Value = string.Format("{0}", aircraft.horVelocity / 100.0);
            }
            else
            {
                result.Cells[6].Value = "";
            }
            if (aircraft.validVelocity)
            {
                result.Cells[7].Value = string.Format("{0}", aircraft.verVelocity / 100.0);
            }
            else
            {
                result.Cells[7].Value = "";
            }
            if (aircraft.validCallsign)
            {
                result.Cells[8].Value = aircraft.callSign;
            }
            else
            {
                result.Cells[8].Value = "";
            }
            // Time since last contact is shown whatever the validity flags say.
            result.Cells[9].Value = string.Format("{0}", aircraft.tslc);
            return result;
        }

        /// <summary>
        /// Merges a report from the communicator's thread into aircraftList on the UI thread,
        /// shows the list one row an aircraft, and queues the report for Virtual Radar Server.
        /// </summary>
        private void processAircraft(Aircraft aircraft)
        {
            if (this.aircraftDGV.InvokeRequired)
            {
                this.aircraftDGV.BeginInvoke(new AircraftMessageDelegate(this.processAircraft), new object[] { aircraft });
                return;
            }
            // The SortedList indexer returns null when no key compares equal. On the first report
            // the object itself is stored, and later reports are merged into that stored instance.
            Aircraft? known = (Aircraft?)this.aircraftList[aircraft];
            if (known == null)
            {
                this.aircraftList.Add(aircraft, aircraft);
            }
            else
            {
                known.updateAircraft(aircraft);
            }
            // The whole grid is rebuilt on every report, with rows in the list's sorted order, not
            // the order of arrival.
            this.aircraftDGV.Rows.Clear();
            foreach (Aircraft item in this.aircraftList.Values)
            {
                this.aircraftDGV.Rows.Add(this.rowStringFromAircraft(item));
            }
            // The incoming report is queued to the receiver, not the merged entry from the list.
            this.vrsReceiver.addAircraftToQueue(aircraft);
        }

        /// <summary>
        /// Starts the serial link on the chosen port. Only a successful start locks the port box
        /// and switches the buttons to Stop.
        /// </summary>
        private void startButton_Click(object sender, EventArgs e)
        {
            string portName = this.comComboBox.Text;
            if (portName != null)
            {
                if (portName.Length != 0)
                {
                    bool started = this.communicator.startCommunication(portName);
                    this.addLogMessage(string.Format("Start Communication {0}\r\n", started));
                    if (started)
                    {
                        this.stopButton.Enabled = true;
                        this.startButton.Enabled = false;
                        this.comComboBox.Enabled = false;
                    }
                    else
                    {
                        this.stopButton.Enabled = false;
                        this.startButton.Enabled = true;
                        this.comComboBox.Enabled = true;
                        MessageBox.Show(string.Format("Unable to connect to serial Port {0}!", portName), "Serial port connection failed!");
                    }
                    // Returning here skips the empty-name message below, which is reached only for
                    // a null or empty port name.
                    return;
                }
            }
            this.stopButton.Enabled = false;
            this.startButton.Enabled = true;
            this.comComboBox.Enabled = true;
            MessageBox.Show("Please enter a serial port Name.", "Serial port name empty!!");
        }

        /// <summary>
        /// Resets the buttons whatever stopCommunication returns. The result is only written to the
        /// log.
        /// </summary>
        private void stopButton_Click(object sender, EventArgs e)
        {
            bool stopped = this.communicator.stopCommunication();
            this.addLogMessage(string.Format("Stop Communication {0}\r\n", stopped));
            this.stopButton.Enabled = false;
            this.startButton.Enabled = true;
            this.comComboBox.Enabled = true;
        }

        /// <summary>
        /// Runs when the serial link drops. After moving to the UI thread, it puts the buttons back
        /// to the stopped state and alerts the user.
        /// </summary>
        private void receivedPingDisconnect()
        {
            if (this.stopButton.InvokeRequired)
            {
                this.stopButton.BeginInvoke(new ReceivedPingDisconnectDelegate(this.receivedPingDisconnect));
            }
            else
            {
                this.stopButton.Enabled = false;
                this.startButton.Enabled = true;
                this.comComboBox.Enabled = true;
                MessageBox.Show("Connection to serial port was lost.", "Connection lost!!!");
            }
        }

        private void clearButton_Click(object sender, EventArgs e)
        {
            this.clearLog();
            this.aircraftDGV.Rows.Clear();
            // Emptying the list as well means the next report for a known aircraft is added again
            // as new.
            this.aircraftList.Clear();
        }

        /// <summary>
        /// Connects the receiver to localhost on the typed port. Only success switches the buttons
        /// to Disconnect.
        /// </summary>
        private void connectButton_Click(object sender, EventArgs e)
        {
            bool connected = false;
            try
            {
                // "abc" or an empty box throws FormatException; "99999999999" throws
                // OverflowException; "70000" parses but then fails the range check below.
                int tcpPort = Convert.ToInt32(this.portTextBox.Text);
                if (tcpPort > 65535 || tcpPort <= 0)
                {
                    MessageBox.Show("Please enter a port number between 1 and 65535.", "Invalid port number!");
                }
                else if (this.vrsReceiver.connect("localhost", tcpPort, 0))
                {
                    connected = true;
                }
                else
                {
                    MessageBox.Show("Unable to connect to Virtual Radar Server.", "Connection failed!");
                }
            }
            catch (FormatException)
            {
                MessageBox.Show("Please enter digits 0 - 9.", "Invalid port number!");
            }
            catch (OverflowException)
            {
                MessageBox.Show("The port number is too high. Please enter a port number between 0 and 65535.", "Invalid port number!");
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
            if (connected)
            {
                this.disconnectButton.Enabled = true;
                this.connectButton.Enabled = false;
                return;
            }
            this.disconnectButton.Enabled = false;
            this.connectButton.Enabled = true;
        }

        private void disconnectButton_Click(object sender, EventArgs e)
        {
            // Calls disconnect only when a link exists, but resets the buttons in every case.
            if (this.vrsReceiver.isConnected())
            {
                this.vrsReceiver.disconnect();
            }
            this.disconnectButton.Enabled = false;
            this.connectButton.Enabled = true;
        }

        /// <summary>
        /// Runs when the receiver's link drops. After moving to the UI thread, it restores the
        /// Connect button and alerts the user.
        /// </summary>
        private void receivedDisconnect()
        {
            if (this.disconnectButton.InvokeRequired)
            {
                this.disconnectButton.BeginInvoke(new ReceivedDisconnectDelegate(this.receivedDisconnect));
            }
            else
            {
                this.disconnectButton.Enabled = false;
                this.connectButton.Enabled = true;
                MessageBox.Show("Connection to Virtual Radar Server was lost.", "Connection lost!!!");
            }
        }

        /// <summary>
        /// Builds one synthetic aircraft and queues that same object 100 times to the receiver. It
        /// does nothing when the receiver is not connected, and the grid and aircraftList are never
        /// touched.
        /// </summary>
        private void sendDataButton_Click(object sender, EventArgs e)
        {
            if (this.vrsReceiver.isConnected())
            {
                Aircraft aircraft = new Aircraft();
                // 0x123456 + 0..2 gives three consecutive addresses.
                aircraft.ICAO = (uint)(0x123456 + MainForm.testIcaoOffset);
                MainForm.testIcaoOffset = (MainForm.testIcaoOffset + 1) % 3;
                aircraft.validCallsign = true;
                aircraft.callSign = "Y5KJ5F82";
                aircraft.validLatLog = true;
                // Latitude moves by 20000 units (0.002 degrees after the /10000000 display scale)
                // for each index 0..9.
                aircraft.latitude = MainForm.testPositionIndex * 20000 + 356128210;
                // The % and * bind before the subtraction, so longitude alternates between
                // -975182320 and -975162320.
                aircraft.longitude = MainForm.testPositionIndex % 2 * 20000 - 975182320;
                MainForm.testPositionIndex = (MainForm.testPositionIndex + 1) % 10;
                aircraft.validVelocity = true;
                aircraft.horVelocity = 50000;
                aircraft.verVelocity = 32;
                aircraft.validHeading = true;
                aircraft.heading = (ushort)MainForm.testHeading;
                // Heading goes 0, 2000, ..., 34000 and then back to 0, that is 20 degrees per
                // click.
                MainForm.testHeading = (MainForm.testHeading + 2000u) % 36000u;
                for (int i = 0; i < 100; i++)
                {
                    this.vrsReceiver.addAircraftToQueue(aircraft);
                }
            }
        }

        /// <summary>
        /// Clears the list before reloading it, so repeated refreshes leave no duplicate port
        /// names.
        /// </summary>
        private void refreshSerialPortList()
        {
            this.comComboBox.Items.Clear();
            string[] portNames = System.IO.Ports.SerialPort.GetPortNames();
            this.comComboBox.Items.AddRange(portNames);
        }

        /// <summary>
        /// Reloads the ports each time the list opens, so newly attached serial ports appear.
        /// </summary>
        private void comComboBox_DropDown(object sender, EventArgs e)
        {
            this.refreshSerialPortList();
        }
    }
}
