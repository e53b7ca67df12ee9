' A plain stand-in for the web server program's control port, for trying and testing the manager.
' It keeps the web server's settings (port number and folder) and its running state, and answers
' the manager's commands: one message per connection, text in Encoding.Default. It serves no web
' pages. Start it with the control port as its first argument.
Imports System.Net
Imports System.Net.Sockets
Imports System.Security
Imports System.Text
Imports System.Xml

Module ControlServer
    Dim PortNumber As String = "80"
    Dim DirName As String = "/var/www"
    Dim Running As Boolean = False

    Sub Main(ByVal args As String())
        Dim listener As New TcpListener(IPAddress.Loopback, Integer.Parse(args(0)))
        listener.Start()
        Console.WriteLine("listening on port " & args(0))
        Do
            Using client As TcpClient = listener.AcceptTcpClient()
                Dim ns As NetworkStream = client.GetStream()
                Dim buffer As Byte() = New Byte(client.ReceiveBufferSize) {}
                Dim count As Integer = ns.Read(buffer, 0, buffer.Length)
                Dim reply As Byte() = Encoding.Default.GetBytes(Answer(Encoding.Default.GetString(buffer, 0, count)))
                ns.Write(reply, 0, reply.Length)
            End Using
        Loop
    End Sub

    Function Answer(ByVal message As String) As String
        Const SendCommand As String = "system_message /send/"
        If message = "system_message /getinfo/" Then
            Return "<?xml version=""1.0""?><webserver><portnumber>" & SecurityElement.Escape(PortNumber) &
                   "</portnumber><dir>" & SecurityElement.Escape(DirName) &
                   "</dir><status>" & If(Running, "1", "0") & "</status></webserver>"
        ElseIf message.StartsWith(SendCommand) Then
            Dim xmlDoc As New XmlDocument
            xmlDoc.XmlResolver = Nothing
            Try
                xmlDoc.LoadXml(message.Substring(SendCommand.Length))
            Catch ex As XmlException
                Return "error: the settings are not XML: " & ex.Message
            End Try
            PortNumber = xmlDoc.GetElementsByTagName("portnumber")(0).InnerText
            DirName = xmlDoc.GetElementsByTagName("dir")(0).InnerText
            Return "settings kept: port " & PortNumber & ", folder " & DirName
        ElseIf message = "system_message /start/" Then
            Running = True
            Return "web server started"
        ElseIf message = "system_message /stop/" Then
            Running = False
            Return "web server stopped"
        End If
        Return "error: unknown command: " & message
    End Function
End Module
