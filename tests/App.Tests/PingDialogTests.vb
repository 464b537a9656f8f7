<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the Ping dialog as a user would: the proxy setting sends its SOAP calls to a server in
''' this test, and the message box it shows is read and closed by a timer.
''' </summary>
Public Class PingDialogTests
    Implements IDisposable

    ''' <summary>
    ''' Registry key that the constructor fills with WPURL and that Dispose removes along with its
    ''' parent key, so each test starts without leftover values.
    ''' </summary>
    Private Const WP_KEY As String = "Software\Eltelix\Raisers Edge\7.0"
    Private ReadOnly _port As Integer
    Private ReadOnly _listener As New HttpListener()
    Private ReadOnly _requests As New List(Of String)
    ' The PingResult the server answers; Nothing sends back the s argument it received, or true.
    Private _result As String

    Public Sub New()
        ' Binding port 0 lets the OS choose a free loopback port; the probe is stopped straight
        ' away so the HttpListener can take that same port.
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        _port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        ' Under Mono this keeps the registry keys written below in a folder under the temp path,
        ' away from the user's own store.
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Path.GetTempPath(), "app-tests-registry"))
        Registry.LocalMachine.CreateSubKey(WP_KEY).SetValue("WPURL", "http://127.0.0.1:" & _port & "/des/WealthPoint.asmx")
        ' Every request, whatever its host, is sent to the listener through this proxy, so RawUrl
        ' holds the full target URL and the tests can check which server was called.
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:" & _port)
        _listener.Prefixes.Add("http://*:" & _port & "/")
        _listener.Start()
        Dim server As New Thread(AddressOf Serve)
        server.IsBackground = True
        server.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _listener.Close()
        Registry.LocalMachine.DeleteSubKeyTree("Software\Eltelix")
    End Sub

    ''' <summary>
    ''' Runs on a background thread until Dispose closes the listener; GetContext then throws, and
    ''' the empty Catch ends the loop quietly.
    ''' </summary>
    Private Sub Serve()
        Try
            Do
                Dim context As HttpListenerContext = _listener.GetContext()
                Dim request As String = New StreamReader(context.Request.InputStream).ReadToEnd()
                SyncLock _requests
                    ' Each test gets a new instance of this class, so the list holds only that
                    ' test's calls and Single() can be used on it.
                    _requests.Add(context.Request.RawUrl & " " & request)
                End SyncLock
                ' The response namespace is chosen by the request body: a body that mentions
                ' WSEServer gets the first namespace, any other body gets the second.
                Dim ns As String = If(request.Contains("WSEServer"), "http://tempuri.org/WSEServer/Service1", "http://tempuri.org/DES/WealthPoint")
                Dim echo As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(request, "<s>(.*)</s>")
                ' _result takes priority, then the echoed s argument, then "true"; for example, a
                ' body holding <s>Ping</s> is answered with Ping.
                Dim result As String = If(_result, If(echo.Success, echo.Groups(1).Value, "true"))
                Dim body As Byte() = Text.Encoding.UTF8.GetBytes("<?xml version=""1.0"" encoding=""utf-8""?><soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/""><soap:Body><PingResponse xmlns=""" & ns & """><PingResult>" & result & "</PingResult></PingResponse></soap:Body></soap:Envelope>")
                context.Response.ContentType = "text/xml; charset=utf-8"
                context.Response.OutputStream.Write(body, 0, body.Length)
                context.Response.Close()
            Loop
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>Clicks Ping and returns the text of the message box that it shows.</summary>
    Private Shared Function ClickPing(ByVal dialog As Ping.Ping) As String
        Dim shown As String = Nothing
        ' PerformClick blocks while the modal box is open, and this timer ticks inside the box's
        ' message loop to read and close it.
        Dim timer As New Windows.Forms.Timer()
        timer.Interval = 50
        AddHandler timer.Tick,
            Sub()
                For Each form As Form In Application.OpenForms
                    If form.Text = "Ping Results" Then
                        ' The message is the one text field of the box that is set.
                        shown = form.GetType().GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
                            Where(Function(f) f.FieldType Is GetType(String)).Select(Function(f) CStr(f.GetValue(form))).
                            Single(Function(t) Not String.IsNullOrEmpty(t))
                        form.Close()
                        ' Stopping here keeps later ticks from looking for a box that is already
                        ' gone.
                        timer.Stop()
                        Exit For
                    End If
                Next
            End Sub
        timer.Start()
        dialog.btnPing.PerformClick()
        ' Returns Nothing if no box titled Ping Results was ever found.
        timer.Dispose()
        Return shown
    End Function

    Private Shared Function OpenDialog() As Ping.Ping
        Dim dialog As New Ping.Ping()
        ' Show raises Load, so the combo box and URL field hold their starting values before the
        ' tests read them.
        dialog.Show()
        Return dialog
    End Function

    <Fact>
    Public Sub OpensOnExtensionServerAndUrlFollowsTheServer()
        Using dialog As Ping.Ping = OpenDialog()
            Assert.Equal("Ping Eltelix Server", dialog.Text)
            Assert.Equal("Extension Server", dialog.cboServer.Text)
            Assert.Equal("http://update1.example/780/Discovery.asmx", dialog.txtUrl.Text)
            ' Picking the second server makes the dialog read WPURL from the registry key set in
            ' the constructor.
            dialog.cboServer.SelectedIndex = 1
            Assert.Equal("http://127.0.0.1:" & _port & "/des/WealthPoint.asmx", dialog.txtUrl.Text)
        End Using
    End Sub

    <Fact>
    Public Sub WealthPointUrlFallsBackToTheDefaultWithoutWpurl()
        ' An empty WPURL and, further down, a missing key must both lead to the same default URL.
        Registry.LocalMachine.OpenSubKey(WP_KEY, True).SetValue("WPURL", "")
        Using dialog As Ping.Ping = OpenDialog()
            dialog.cboServer.SelectedIndex = 1
            Assert.Equal("https://service.example/des/WealthPoint.asmx", dialog.txtUrl.Text)
        End Using
        Registry.LocalMachine.DeleteSubKeyTree(WP_KEY)
        Using dialog As Ping.Ping = OpenDialog()
            dialog.cboServer.SelectedIndex = 1
            Assert.Equal("https://service.example/des/WealthPoint.asmx", dialog.txtUrl.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ExtensionServerPingSucceedsWhenTheTextComesBack()
        Using dialog As Ping.Ping = OpenDialog()
            Assert.Equal("Ping successful.", ClickPing(dialog))
            ' The full update URL appears only because of the proxy, since the listener does not
            ' serve that host itself.
            Assert.Contains("http://update1.example/780/Discovery.asmx", _requests.Single())
            Assert.Contains("<s>Ping</s>", _requests.Single())
        End Using
    End Sub

    <Fact>
    Public Sub ExtensionServerPingFailsWhenAnotherTextComesBack()
        ' A fixed answer that differs from the sent text Ping must be reported as a failure.
        _result = "Pong"
        Using dialog As Ping.Ping = OpenDialog()
            Assert.Equal("Ping failed.", ClickPing(dialog))
        End Using
    End Sub

    <Fact>
    Public Sub PingShowsTheErrorWhenNoServerAnswers()
        ' Nothing listens on loopback port 1, so the request fails and the dialog shows the
        ' exception text after its prefix.
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:1")
        Using dialog As Ping.Ping = OpenDialog()
            Assert.StartsWith("Ping failed with error:" & vbCrLf & vbCrLf, ClickPing(dialog))
        End Using
    End Sub

    <Fact>
    Public Sub WealthPointPingGoesToTheWpurl()
        Using dialog As Ping.Ping = OpenDialog()
            dialog.cboServer.SelectedIndex = 1
            Assert.Equal("Ping successful.", ClickPing(dialog))
            Assert.Contains("/des/WealthPoint.asmx", _requests.Single())
            ' Answering false from this server must give the failure message.
            _result = "false"
            Assert.Equal("Ping failed.", ClickPing(dialog))
        End Using
    End Sub

    <Fact>
    Public Sub CloseEndsTheDialog()
        Dim dialog As Ping.Ping = OpenDialog()
        dialog.btnClose.PerformClick()
        ' Closing a form shown without a modal loop disposes it.
        Assert.True(dialog.IsDisposed)
    End Sub
End Class
