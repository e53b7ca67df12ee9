' The tests share the process's working directory, where Form1 looks for connect_info.xml,
' so they stay in one class and run one at a time.
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own randomly named temp folder, so a connect_info.xml left by
    ''' one test cannot be read by the next.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private form As Form1
    Private server As Process

    Public Sub New()
        Directory.CreateDirectory(folder)
        Environment.CurrentDirectory = folder
    End Sub

    ''' <summary>
    ''' The working directory is moved out of the folder before the recursive delete, so the folder
    ''' being removed is not the current directory.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If form IsNot Nothing Then form.Dispose()
        If server IsNot Nothing Then server.Kill()
        Environment.CurrentDirectory = Path.GetTempPath()
        Directory.Delete(folder, True)
    End Sub

    ''' <summary>
    ''' The file is written by relative name, so it lands in the test folder, and it is written
    ''' before the form is created and shown so the form can find it.
    ''' </summary>
    Private Sub ShowForm(ByVal connectInfo As String)
        File.WriteAllText("connect_info.xml", connectInfo)
        form = New Form1()
        form.Show()
    End Sub

    ' Starts the control server stand-in from stubs/ on a free loopback port and shows a Form1
    ' whose connect_info.xml holds that port and the given hostname element.
    Private Sub ShowFormWithServer(ByVal hostnameElement As String)
        ' Port 0 lets the system choose a free loopback port; the listener is stopped straight
        ' away so the control server can bind that same port.
        Dim freePort As New TcpListener(IPAddress.Loopback, 0)
        freePort.Start()
        Dim port As Integer = CType(freePort.LocalEndpoint, IPEndPoint).Port
        freePort.Stop()
        Dim serverPath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "controlserver.exe")
        ' The port goes to the server as its only argument, and output is redirected so the next
        ' line can be read.
        server = Process.Start(New ProcessStartInfo("mono", serverPath & " " & port) With {
            .UseShellExecute = False, .RedirectStandardOutput = True})
        ' The server prints its "listening" line only after listener.Start(), so waiting for it
        ' keeps the form from connecting too early.
        server.StandardOutput.ReadLine()
        ShowForm("<connect_info>" & hostnameElement & "<portnumber>" & port & "</portnumber></connect_info>")
    End Sub

    Private Sub Click(ByVal name As String)
        Find(Of Button)(name).PerformClick()
    End Sub

    ' Clicks a button that asks to confirm, and answers the MessageBox from a timer.
    Private Sub ClickAndAnswer(ByVal name As String, ByVal answer As DialogResult)
        ' PerformClick does not return while the confirmation box is open, so the answer comes
        ' from a timer that ticks during that modal loop.
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                ' The first open form that is not the test's own form is taken as the box; setting
                ' its DialogResult closes it, and stopping the timer makes it answer only once.
                For Each box As Form In Application.OpenForms
                    If box IsNot form Then
                        timer.Stop()
                        box.DialogResult = answer
                        Exit For
                    End If
                Next
            End Sub
        timer.Start()
        Click(name)
    End Sub

    Private Function Find(Of T As Control)(ByVal name As String) As T
        ' With searchAllChildren set to True, nested controls are found too; a missing name fails
        ' at the index (0).
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    <Fact>
    Public Sub StartShowsHostnameFromConnectInfoWithSendDisabled()
        ' The portnumber here is 1 and txtPort must stay empty, which shows that opening the form
        ' fills only the host.
        ShowForm("<connect_info><hostname>127.0.0.1</hostname><portnumber>1</portnumber></connect_info>")

        Assert.Equal("127.0.0.1", Find(Of TextBox)("txtHost").Text)
        Assert.Equal("", Find(Of TextBox)("txtPort").Text)
        Assert.Equal("", Find(Of Label)("lblStatus").Text)
        Assert.False(Find(Of Button)("btnSend").Enabled)
    End Sub

    <Fact>
    Public Sub GetServerInfoFillsFieldsLogsReplyAndSavesAddress()
        ShowFormWithServer("<hostname>localhost</hostname>")
        ' connect_info.xml says localhost, so the hostname saved afterwards must come from the
        ' text box.
        Find(Of TextBox)("txtHost").Text = "127.0.0.1"

        Click("btnConnect")

        Assert.Equal("80", Find(Of TextBox)("txtPort").Text)
        Assert.Equal("/var/www", Find(Of TextBox)("txtDir").Text)
        Assert.Equal("停止しています", Find(Of Label)("lblStatus").Text)
        Assert.Contains("<dir>/var/www</dir>", Find(Of TextBox)("txtInfo").Text)
        Assert.Equal("127.0.0.1", form.GetXmlValue("hostname"))
        Assert.True(Find(Of Button)("btnSend").Enabled)
    End Sub

    <Fact>
    Public Sub ApplySettingsSendsThemOnOkAndNothingOnCancel()
        ' After Cancel, fetching the info again shows the stub's starting values, which proves
        ' nothing was sent.
        ShowFormWithServer("<hostname>127.0.0.1</hostname>")
        Click("btnConnect")
        Find(Of TextBox)("txtPort").Text = "8080"
        ' The folder holds &, < and >, so it passes only if it is escaped both in the send message
        ' and in the getinfo reply.
        Find(Of TextBox)("txtDir").Text = "/srv/a&b<c>"

        ClickAndAnswer("btnSend", DialogResult.Cancel)
        Click("btnConnect")
        Assert.Equal("80", Find(Of TextBox)("txtPort").Text)
        Assert.Equal("/var/www", Find(Of TextBox)("txtDir").Text)

        Find(Of TextBox)("txtPort").Text = "8080"
        Find(Of TextBox)("txtDir").Text = "/srv/a&b<c>"
        ClickAndAnswer("btnSend", DialogResult.OK)
        Assert.Contains("settings kept", Find(Of TextBox)("txtInfo").Text)
        Click("btnConnect")
        Assert.Equal("8080", Find(Of TextBox)("txtPort").Text)
        Assert.Equal("/srv/a&b<c>", Find(Of TextBox)("txtDir").Text)
    End Sub

    <Fact>
    Public Sub StartAndStopSetStatusLabelAndServerState()
        ShowFormWithServer("<hostname>127.0.0.1</hostname>")

        ' Start is clicked without fetching the info first; the later fetch then checks the stub's
        ' status flag as well as the label.
        Click("btnStart")
        Assert.Equal("開始しています", Find(Of Label)("lblStatus").Text)
        Assert.Contains("started", Find(Of TextBox)("txtInfo").Text)
        Click("btnConnect")
        Assert.Equal("開始しています", Find(Of Label)("lblStatus").Text)

        Click("btnStop")
        Assert.Equal("停止しています", Find(Of Label)("lblStatus").Text)
        Assert.Contains("stopped", Find(Of TextBox)("txtInfo").Text)
        Click("btnConnect")
        Assert.Equal("停止しています", Find(Of Label)("lblStatus").Text)
    End Sub

    <Fact>
    Public Sub ClearEmptiesLogFilledByReplies()
        ShowFormWithServer("<hostname>127.0.0.1</hostname>")
        Click("btnStart")
        Assert.NotEqual("", Find(Of TextBox)("txtInfo").Text)

        Click("btnClear")

        Assert.Equal("", Find(Of TextBox)("txtInfo").Text)
    End Sub

    <Fact>
    Public Sub GetServerInfoAddsHostnameThatConnectInfoLacks()
        ' An empty string leaves connect_info.xml with no hostname element at all.
        ShowFormWithServer("")
        Find(Of TextBox)("txtHost").Text = "127.0.0.1"

        Click("btnConnect")

        Assert.Equal("127.0.0.1", form.GetXmlValue("hostname"))
    End Sub
End Class
