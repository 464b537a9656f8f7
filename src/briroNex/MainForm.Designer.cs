namespace briroNex
{
    using System;
    using System.CodeDom.Compiler;
    using System.Windows.Forms;
    using System.ComponentModel;
    using System.Drawing;

    public partial class MainForm : Form
    {
        private IContainer components;

        private Button startButton;


        private TextBox logTextBox;


        private Button stopButton;


        private Button clearLogButton;


        private DataGridView aircraftDGV;


        private Button connectButton;


        private Label label1;


        private TextBox portTextBox;


        private Button disconnectButton;


        private Button sendDataButton;


        private Label comLabel;


        private DataGridViewTextBoxColumn type;


        private DataGridViewTextBoxColumn icao;


        private DataGridViewTextBoxColumn lat;


        private DataGridViewTextBoxColumn lon;


        private DataGridViewTextBoxColumn alt;


        private DataGridViewTextBoxColumn head;


        private DataGridViewTextBoxColumn hor;


        private DataGridViewTextBoxColumn ver;


        private DataGridViewTextBoxColumn clsg;


        private DataGridViewTextBoxColumn tslc;


        private ComboBox comComboBox;
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                try
                {
                    this.releaseResources();
                }
                finally
                {
                    base.Dispose(true);
                }
            }
            else
            {
                base.Dispose(false);
            }
        }

        private void releaseResources()
        {
            if (this.components != null)
            {
                this.components.Dispose();
            }
            this.communicator.dataMessageDelegate = null;
            this.communicator.aircraftMessageDelegate = null;
            this.communicator.disconnectDelegate = null;
            this.vrsReceiver.disconnectDelegate = null;
            // Ends the serial and sender threads, so that closing the window ends the program.
            this.communicator.Dispose();
            this.vrsReceiver.disconnect();
        }
        private void InitializeComponent()
        {
            DataGridViewCellStyle dataGridViewCellStyle = new DataGridViewCellStyle();
            ComponentResourceManager componentResourceManager = new ComponentResourceManager(typeof(MainForm));
            this.startButton = new Button();
            this.logTextBox = new TextBox();
            this.stopButton = new Button();
            this.clearLogButton = new Button();
            this.aircraftDGV = new DataGridView();
            this.type = new DataGridViewTextBoxColumn();
            this.icao = new DataGridViewTextBoxColumn();
            this.lat = new DataGridViewTextBoxColumn();
            this.lon = new DataGridViewTextBoxColumn();
            this.alt = new DataGridViewTextBoxColumn();
            this.head = new DataGridViewTextBoxColumn();
            this.hor = new DataGridViewTextBoxColumn();
            this.ver = new DataGridViewTextBoxColumn();
            this.clsg = new DataGridViewTextBoxColumn();
            this.tslc = new DataGridViewTextBoxColumn();
            this.connectButton = new Button();
            this.label1 = new Label();
            this.portTextBox = new TextBox();
            this.disconnectButton = new Button();
            this.sendDataButton = new Button();
            this.comLabel = new Label();
            this.comComboBox = new ComboBox();
            ((ISupportInitialize)this.aircraftDGV).BeginInit();
            this.SuspendLayout();
            this.startButton.Location = new System.Drawing.Point(204, 14);
            this.startButton.Name = "startButton";
            this.startButton.Size = new System.Drawing.Size(75, 23);
            this.startButton.TabIndex = 0;
            this.startButton.Text = "Start";
            this.startButton.UseVisualStyleBackColor = true;
            this.startButton.Click += new EventHandler(this.startButton_Click);
            this.logTextBox.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.logTextBox.BorderStyle = BorderStyle.FixedSingle;
            this.logTextBox.Font = new System.Drawing.Font("Consolas", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            this.logTextBox.Location = new System.Drawing.Point(12, 357);
            this.logTextBox.Multiline = true;
            this.logTextBox.Name = "logTextBox";
            this.logTextBox.ScrollBars = ScrollBars.Vertical;
            this.logTextBox.Size = new System.Drawing.Size(954, 167);
            this.logTextBox.TabIndex = 1;
            this.stopButton.Enabled = false;
            this.stopButton.Location = new System.Drawing.Point(286, 14);
            this.stopButton.Name = "stopButton";
            this.stopButton.Size = new System.Drawing.Size(75, 23);
            this.stopButton.TabIndex = 2;
            this.stopButton.Text = "Stop";
            this.stopButton.UseVisualStyleBackColor = true;
            this.stopButton.Click += new EventHandler(this.stopButton_Click);
            this.clearLogButton.Location = new System.Drawing.Point(368, 14);
            this.clearLogButton.Name = "clearLogButton";
            this.clearLogButton.Size = new System.Drawing.Size(75, 23);
            this.clearLogButton.TabIndex = 3;
            this.clearLogButton.Text = "Clear";
            this.clearLogButton.UseVisualStyleBackColor = true;
            this.clearLogButton.Click += new EventHandler(this.clearButton_Click);
            this.aircraftDGV.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.aircraftDGV.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
            dataGridViewCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
            dataGridViewCellStyle.BackColor = SystemColors.Control;
            dataGridViewCellStyle.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            dataGridViewCellStyle.ForeColor = SystemColors.WindowText;
            dataGridViewCellStyle.SelectionBackColor = SystemColors.Highlight;
            dataGridViewCellStyle.SelectionForeColor = SystemColors.HighlightText;
            dataGridViewCellStyle.WrapMode = DataGridViewTriState.True;
            this.aircraftDGV.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle;
            this.aircraftDGV.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.aircraftDGV.Columns.AddRange(new DataGridViewColumn[]
            {
            this.type,
            this.icao,
            this.lat,
            this.lon,
            this.alt,
            this.head,
            this.hor,
            this.ver,
            this.clsg,
            this.tslc
            });
            this.aircraftDGV.Location = new System.Drawing.Point(12, 43);
            this.aircraftDGV.Name = "aircraftDGV";
            this.aircraftDGV.RowHeadersVisible = false;
            this.aircraftDGV.Size = new System.Drawing.Size(954, 308);
            this.aircraftDGV.TabIndex = 5;
            DataGridViewCellStyle dataGridViewCellStyle2 = new DataGridViewCellStyle();
            dataGridViewCellStyle2.Alignment = DataGridViewContentAlignment.MiddleCenter;
            this.type.DefaultCellStyle = dataGridViewCellStyle2;
            this.type.HeaderText = "Type";
            this.type.Name = "type";
            this.type.ReadOnly = true;
            this.icao.HeaderText = "ICAO";
            this.icao.Name = "icao";
            this.icao.ReadOnly = true;
            DataGridViewCellStyle dataGridViewCellStyle3 = new DataGridViewCellStyle();
            dataGridViewCellStyle3.Alignment = DataGridViewContentAlignment.MiddleRight;
            this.lat.DefaultCellStyle = dataGridViewCellStyle3;
            this.lat.HeaderText = "Latitude";
            this.lat.Name = "lat";
            this.lat.ReadOnly = true;
            DataGridViewCellStyle dataGridViewCellStyle4 = new DataGridViewCellStyle();
            dataGridViewCellStyle4.Alignment = DataGridViewContentAlignment.MiddleRight;
            this.lon.DefaultCellStyle = dataGridViewCellStyle4;
            this.lon.HeaderText = "Longitude";
            this.lon.Name = "lon";
            this.lon.ReadOnly = true;
            DataGridViewCellStyle dataGridViewCellStyle5 = new DataGridViewCellStyle();
            dataGridViewCellStyle5.Alignment = DataGridViewContentAlignment.MiddleRight;
            this.alt.DefaultCellStyle = dataGridViewCellStyle5;
            this.alt.HeaderText = "Altitude";
            this.alt.Name = "alt";
            this.alt.ReadOnly = true;
            DataGridViewCellStyle dataGridViewCellStyle6 = new DataGridViewCellStyle();
            dataGridViewCellStyle6.Alignment = DataGridViewContentAlignment.MiddleCenter;
            this.head.DefaultCellStyle = dataGridViewCellStyle6;
            this.head.HeaderText = "Heading";
            this.head.Name = "head";
            this.head.ReadOnly = true;
            DataGridViewCellStyle dataGridViewCellStyle7 = new DataGridViewCellStyle();
            dataGridViewCellStyle7.Alignment = DataGridViewContentAlignment.MiddleRight;
            this.hor.DefaultCellStyle = dataGridViewCellStyle7;
            this.hor.HeaderText = "Hor. Velocity";
            this.hor.Name = "hor";
            this.hor.ReadOnly = true;
            DataGridViewCellStyle dataGridViewCellStyle8 = new DataGridViewCellStyle();
            dataGridViewCellStyle8.Alignment = DataGridViewContentAlignment.MiddleRight;
            this.ver.DefaultCellStyle = dataGridViewCellStyle8;
            this.ver.HeaderText = "Ver. Velocity";
            this.ver.Name = "ver";
            this.ver.ReadOnly = true;
            DataGridViewCellStyle dataGridViewCellStyle9 = new DataGridViewCellStyle();
            dataGridViewCellStyle9.Alignment = DataGridViewContentAlignment.MiddleCenter;
            this.clsg.DefaultCellStyle = dataGridViewCellStyle9;
            this.clsg.HeaderText = "Callsign";
            this.clsg.Name = "clsg";
            this.clsg.ReadOnly = true;
            DataGridViewCellStyle dataGridViewCellStyle10 = new DataGridViewCellStyle();
            dataGridViewCellStyle10.Alignment = DataGridViewContentAlignment.MiddleRight;
            this.tslc.DefaultCellStyle = dataGridViewCellStyle10;
            this.tslc.HeaderText = "Time since last contact";
            this.tslc.Name = "tslc";
            this.tslc.ReadOnly = true;
            this.connectButton.Location = new System.Drawing.Point(584, 14);
            this.connectButton.Name = "connectButton";
            this.connectButton.Size = new System.Drawing.Size(75, 23);
            this.connectButton.TabIndex = 6;
            this.connectButton.Text = "Connect";
            this.connectButton.UseVisualStyleBackColor = true;
            this.connectButton.Click += new EventHandler(this.connectButton_Click);
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(477, 19);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(29, 13);
            this.label1.TabIndex = 7;
            this.label1.Text = "Port:";
            this.portTextBox.Location = new System.Drawing.Point(512, 14);
            this.portTextBox.Name = "portTextBox";
            this.portTextBox.Size = new System.Drawing.Size(53, 20);
            this.portTextBox.TabIndex = 8;
            this.portTextBox.Text = "20000";
            this.portTextBox.TextAlign = HorizontalAlignment.Right;
            this.disconnectButton.Enabled = false;
            this.disconnectButton.Location = new System.Drawing.Point(665, 14);
            this.disconnectButton.Name = "disconnectButton";
            this.disconnectButton.Size = new System.Drawing.Size(75, 23);
            this.disconnectButton.TabIndex = 9;
            this.disconnectButton.Text = "Disconnect";
            this.disconnectButton.UseVisualStyleBackColor = true;
            this.disconnectButton.Click += new EventHandler(this.disconnectButton_Click);
            this.sendDataButton.Location = new System.Drawing.Point(746, 14);
            this.sendDataButton.Name = "sendDataButton";
            this.sendDataButton.Size = new System.Drawing.Size(75, 23);
            this.sendDataButton.TabIndex = 10;
            this.sendDataButton.Text = "Send Data";
            this.sendDataButton.UseVisualStyleBackColor = true;
            this.sendDataButton.Visible = false;
            this.sendDataButton.Click += new EventHandler(this.sendDataButton_Click);
            this.comLabel.AutoSize = true;
            this.comLabel.Location = new System.Drawing.Point(12, 19);
            this.comLabel.Name = "comLabel";
            this.comLabel.Size = new System.Drawing.Size(58, 13);
            this.comLabel.TabIndex = 11;
            this.comLabel.Text = "Serial Port:";
            this.comComboBox.FormattingEnabled = true;
            this.comComboBox.Location = new System.Drawing.Point(77, 15);
            this.comComboBox.Name = "comComboBox";
            this.comComboBox.Size = new System.Drawing.Size(121, 21);
            this.comComboBox.TabIndex = 13;
            this.comComboBox.DropDown += new EventHandler(this.comComboBox_DropDown);
            base.AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
            base.AutoScaleMode = AutoScaleMode.Font;
            base.ClientSize = new System.Drawing.Size(978, 536);
            base.Controls.Add(this.comComboBox);
            base.Controls.Add(this.comLabel);
            base.Controls.Add(this.sendDataButton);
            base.Controls.Add(this.disconnectButton);
            base.Controls.Add(this.portTextBox);
            base.Controls.Add(this.label1);
            base.Controls.Add(this.connectButton);
            base.Controls.Add(this.aircraftDGV);
            base.Controls.Add(this.clearLogButton);
            base.Controls.Add(this.stopButton);
            base.Controls.Add(this.logTextBox);
            base.Controls.Add(this.startButton);
            base.Icon = (Icon)componentResourceManager.GetObject("$this.Icon");
            base.MinimumSize = new System.Drawing.Size(994, 575);
            base.Name = "MainForm";
            this.Text = "pelviVel Ping";
            ((ISupportInitialize)this.aircraftDGV).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
