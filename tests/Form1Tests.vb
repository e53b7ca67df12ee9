' The tests share the process's working directory, where Form1 looks for connect_info.xml,
' so they stay in one class and run one at a time.
Public Class Form1Tests
    Implements IDisposable

    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private form As Form1

    Public Sub New()
        Directory.CreateDirectory(folder)
        Environment.CurrentDirectory = folder
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If form IsNot Nothing Then form.Dispose()
        Environment.CurrentDirectory = Path.GetTempPath()
        Directory.Delete(folder, True)
    End Sub

    Private Sub ShowForm(ByVal connectInfo As String)
        File.WriteAllText("connect_info.xml", connectInfo)
        form = New Form1()
        form.Show()
    End Sub

    Private Function Find(Of T As Control)(ByVal name As String) As T
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    <Fact>
    Public Sub StartShowsHostnameFromConnectInfoWithSendDisabled()
        ShowForm("<connect_info><hostname>127.0.0.1</hostname><portnumber>1</portnumber></connect_info>")

        Assert.Equal("127.0.0.1", Find(Of TextBox)("txtHost").Text)
        Assert.Equal("", Find(Of TextBox)("txtPort").Text)
        Assert.Equal("", Find(Of Label)("lblStatus").Text)
        Assert.False(Find(Of Button)("btnSend").Enabled)
    End Sub
End Class
