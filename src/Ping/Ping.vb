' Windows Forms dialog that checks whether one of two web services answers. On load it resolves
' each endpoint URL: the first is fixed, the second comes from a registry value with a built-in
' fallback. It then selects the first combo entry and shows that URL. Changing the selection
' refreshes the URL box. The Ping button builds the matching proxy, points it at the stored URL
' and reports the outcome in a message box. Pings use the fields, not whatever is typed in txtUrl.
Imports Microsoft.Win32

Namespace Ping
Public Class Ping

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' Filled by GetUrls during load and read by btnPing_Click and HandleServerSelection, so they
    ''' must be set before the combo selection is first handled.
    ''' </summary>
    Private _wseUrl As String = ""
    Private _wpUrl As String = ""
    Private Const WSE_URL As String = "http://update1.example/780/Discovery.asmx"
    Private Const WP_URL As String = "https://service.example/des/WealthPoint.asmx"

    Private Sub Ping_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        GetUrls()
        ' Setting the index can raise SelectedIndexChanged, which already refreshes txtUrl. The
        ' explicit call below fills the box even when the index was already 0 and no event fired.
        cboServer.SelectedIndex = 0
        HandleServerSelection()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnPing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPing.Click

        ' Index 0 targets the first service and 1 the second; any other index, such as -1 with
        ' nothing selected, does nothing.
        Select Case cboServer.SelectedIndex
            Case 0

                Dim Discovery As New com.eltelix.bbwsupdate1.Discovery
                Discovery.Url = _wseUrl
                Try
                    ' Success means the service echoes the sent string back exactly; any other
                    ' reply counts as failure.
                    If Discovery.Ping("Ping") = "Ping" Then
                        MessageBox.Show("Ping successful.", "Ping Results", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else

                        MessageBox.Show("Ping failed.", "Ping Results", MessageBoxButtons.OK, MessageBoxIcon.Error)

                    End If

                Catch ex As Exception
                    ' Network, HTTP and SOAP faults land here, and their message is shown instead
                    ' of the plain failure text.
                    MessageBox.Show("Ping failed with error:" & vbCrLf & vbCrLf & ex.Message, "Ping Results", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
                Discovery = Nothing

            Case 1

                Dim WealthPoint As New com.wealthpoint.www.WealthPoint
                WealthPoint.Url = _wpUrl
                Try

                    ' This service's Ping returns a Boolean, so success is simply a True result.
                    If WealthPoint.Ping() Then
                        MessageBox.Show("Ping successful.", "Ping Results", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        MessageBox.Show("Ping failed.", "Ping Results", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If

                Catch ex As Exception
                    MessageBox.Show("Ping failed with error:" & vbCrLf & vbCrLf & ex.Message, "Ping Results", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
                WealthPoint = Nothing
        End Select

    End Sub

    Private Sub cboServer_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboServer.SelectedIndexChanged
        HandleServerSelection()
    End Sub

    ''' <summary>
    ''' Maps the hive enum to its root key, opens the subkey and returns the named value as a
    ''' string. A missing subkey, a missing value or any exception yields an empty string, which
    ''' GetUrls treats as not configured.
    ''' </summary>
    Private Function GetRegistryValue(ByVal hive As RegistryHive, ByVal key As String, _
    ByVal value As String) As String

        Dim retVal As String = ""
        Dim regKey As RegistryKey
        If hive = RegistryHive.ClassesRoot Then
            regKey = Microsoft.Win32.Registry.ClassesRoot
        ElseIf hive = RegistryHive.CurrentConfig Then
            regKey = Microsoft.Win32.Registry.CurrentConfig
        ElseIf hive = RegistryHive.CurrentUser Then
            regKey = Microsoft.Win32.Registry.CurrentUser
        ElseIf hive = RegistryHive.DynData Then
            regKey = Microsoft.Win32.Registry.DynData
        ElseIf hive = RegistryHive.LocalMachine Then
            regKey = Microsoft.Win32.Registry.LocalMachine
        ElseIf hive = RegistryHive.PerformanceData Then
            regKey = Microsoft.Win32.Registry.PerformanceData
        ElseIf hive = RegistryHive.Users Then
            regKey = Microsoft.Win32.Registry.Users
        End If

        Try
            ' With one argument OpenSubKey opens read-only and returns Nothing when the subkey is
            ' absent.
            Dim keyTest As RegistryKey = regKey.OpenSubKey(key)
            If Not keyTest Is Nothing AndAlso keyTest.GetValue(value) Is Nothing = False Then
                retVal = CStr(keyTest.GetValue(value))
            End If
            If Not keyTest Is Nothing Then keyTest.Close()
        Catch ex As Exception

        End Try

        Return retVal

    End Function

    Private Sub GetUrls()

        _wseUrl = WSE_URL
        ' Only the second URL is configurable. If the registry gives nothing, the result is an
        ' empty string and the next line substitutes WP_URL.
        _wpUrl = GetRegistryValue(RegistryHive.LocalMachine, "Software\Eltelix\Raisers Edge\7.0", "WPURL")
        If _wpUrl.Length = 0 Then _wpUrl = WP_URL

    End Sub

    Private Sub HandleServerSelection()

        ' Uses the same index mapping as btnPing_Click, so the displayed URL is the one the ping
        ' will use.
        Select Case cboServer.SelectedIndex
            Case 0
                txtUrl.Text = _wseUrl
            Case 1
                txtUrl.Text = _wpUrl
        End Select

    End Sub

End Class
End Namespace
