Namespace Ping
Partial Class Ping
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not (components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents cboServer As System.Windows.Forms.ComboBox
    Friend WithEvents lblServer As System.Windows.Forms.Label
    Friend WithEvents btnPing As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents lblUrl As System.Windows.Forms.Label
    Friend WithEvents txtUrl As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cboServer = New System.Windows.Forms.ComboBox
        Me.lblServer = New System.Windows.Forms.Label
        Me.btnPing = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.lblUrl = New System.Windows.Forms.Label
        Me.txtUrl = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'cboServer
        '
        Me.cboServer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboServer.Items.AddRange(New Object() {"Extension Server", "WealthPoint Server"})
        Me.cboServer.Location = New System.Drawing.Point(80, 8)
        Me.cboServer.Name = "cboServer"
        Me.cboServer.Size = New System.Drawing.Size(304, 21)
        Me.cboServer.TabIndex = 1
        '
        'lblServer
        '
        Me.lblServer.Location = New System.Drawing.Point(8, 12)
        Me.lblServer.Name = "lblServer"
        Me.lblServer.Size = New System.Drawing.Size(64, 16)
        Me.lblServer.TabIndex = 0
        Me.lblServer.Text = "Server:"
        Me.lblServer.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnPing
        '
        Me.btnPing.Location = New System.Drawing.Point(128, 64)
        Me.btnPing.Name = "btnPing"
        Me.btnPing.Size = New System.Drawing.Size(64, 24)
        Me.btnPing.TabIndex = 2
        Me.btnPing.Text = "&Ping"
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(200, 64)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(64, 24)
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "&Close"
        '
        'lblUrl
        '
        Me.lblUrl.Location = New System.Drawing.Point(8, 38)
        Me.lblUrl.Name = "lblUrl"
        Me.lblUrl.Size = New System.Drawing.Size(64, 16)
        Me.lblUrl.TabIndex = 4
        Me.lblUrl.Text = "URL:"
        Me.lblUrl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtUrl
        '
        Me.txtUrl.Location = New System.Drawing.Point(80, 34)
        Me.txtUrl.Name = "txtUrl"
        Me.txtUrl.ReadOnly = True
        Me.txtUrl.Size = New System.Drawing.Size(304, 20)
        Me.txtUrl.TabIndex = 5
        Me.txtUrl.Text = ""
        '
        'Ping
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(394, 95)
        Me.Controls.Add(Me.txtUrl)
        Me.Controls.Add(Me.lblUrl)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnPing)
        Me.Controls.Add(Me.lblServer)
        Me.Controls.Add(Me.cboServer)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Ping"
        Me.Text = "Ping Eltelix Server"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
