' Provides a Windows Forms client that manages a remote web server through a control server over
' TCP. Each button handler opens a new TcpClient to the host in txtHost and to the port read from
' connect_info.xml. It writes one "system_message /.../" command, reads one reply, appends that
' reply to txtInfo and closes the connection. The getinfo reply is XML whose portnumber, dir and
' status values fill the form, and the send command carries the edited port and directory back as
' XML. Sending stays disabled until a getinfo exchange has completed, and that exchange also saves
' the host name to the local XML file.
Imports System.Net.Sockets
Imports System.Text
Imports System.Xml

Public Class Form1

    Dim XMLFileName As String = "connect_info.xml"    ' XMLファイルのパス
    ''' <summary>
    ''' This initializer runs during construction after XMLFileName is set, because of declaration
    ''' order. The tag text is implicitly converted to Integer, so the file must exist and hold a
    ''' number before the form is created.
    ''' </summary>
    Dim ConPortNumber As Integer = GetXmlValue("portnumber")        ' 制御サーバーの待ち受けポート番号

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Send stays off until btnConnect_Click finishes an exchange, so settings are only pushed
        ' after the fields were filled from the server.
        btnSend.Enabled = False
        txtHost.Text = GetXmlValue("hostname")
        txtPort.Text = ""
        txtDir.Text = ""
        lblStatus.Text = ""
    End Sub

    Private Sub btnConnect_Click(ByVal sender As System.Object, _
                                 ByVal e As System.EventArgs) Handles btnConnect.Click
        Dim client As New TcpClient()

        ' 制御サーバーに接続する
        client.Connect(txtHost.Text, ConPortNumber)

        ' NetworkStreamを取得する
        Dim ns As NetworkStream = client.GetStream()

        '送信するメッセージ
        Dim strMsg As String = "system_message /getinfo/"
        ' Both sending and decoding use Encoding.Default, so the server has to use the same code
        ' page.
        Dim sendBytes As Byte() = Encoding.Default.GetBytes(strMsg)

        ' サーバーにデータを送信
        ns.Write(sendBytes, 0, sendBytes.Length)

        ' サーバーから送られたデータを受信する
        Dim resBytes As Byte() = New Byte(client.ReceiveBufferSize) {}
        ' New Byte(n) creates n+1 elements, but the read is capped at n. resSize is the number of
        ' bytes actually received, and only those bytes are decoded.
        Dim resSize As Integer = ns.Read(resBytes, 0, client.ReceiveBufferSize)
        ' 受信したデータを文字列に変換
        Dim resMsg As String = Encoding.Default.GetString(resBytes, 0, resSize)

        If resMsg <> "" Then
            txtInfo.Text = txtInfo.Text + vbCrLf + resMsg
            ' Only replies containing an XML declaration are parsed. Any other text is only
            ' logged.
            If InStr(resMsg, "<?xml") > 0 Then
                txtPort.Text = GetXml(resMsg, "portnumber")
                txtDir.Text = GetXml(resMsg, "dir")
                ' Val returns 0 for empty or non-numeric text, so "1" shows started, while "0" or
                ' a missing status tag shows stopped.
                If Val(GetXml(resMsg, "status")) = 1 Then
                    lblStatus.Text = "開始しています"
                Else
                    lblStatus.Text = "停止しています"
                End If
            End If
        End If

        ' 閉じる
        client.Close()

        ' ホスト名をXMLに書き込み
        WriteXML("hostname", txtHost.Text)

        ' This line is reached only if connecting, writing and reading did not throw. The host
        ' name was saved just above under the same condition.
        btnSend.Enabled = True
    End Sub

    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSend.Click
        ' Cancelling returns before any connection is opened.
        If MessageBox.Show("変更はWebサーバーを再起動したときに反映されます。", _
                                        "Webサーバーマネージャ", _
                                        MessageBoxButtons.OKCancel, _
                                        MessageBoxIcon.Question) = DialogResult.Cancel Then
            Exit Sub
        End If

        Dim client As New TcpClient()

        ' 制御サーバーに接続する
        client.Connect(txtHost.Text, ConPortNumber)

        ' xml形式に変換
        Dim sXMLString As String = "<?xml version=""1.0""?><webserver>"
        ' Escape replaces &, <, >, " and ' with entities, so "a&b" becomes "a&amp;b" and typed
        ' text cannot change the element structure.
        sXMLString = sXMLString + "<portnumber>" + System.Security.SecurityElement.Escape(txtPort.Text) + "</portnumber>"
        sXMLString = sXMLString + "<dir>" + System.Security.SecurityElement.Escape(txtDir.Text) + "</dir>"
        sXMLString += "</webserver>"

        ' NetworkStreamを取得する
        Dim ns As NetworkStream = client.GetStream()

        '送信するメッセージ
        Dim strMsg As String = "system_message /send/" + sXMLString
        ' The XML follows the command prefix directly, with no separator.
        Dim sendBytes As Byte() = Encoding.Default.GetBytes(strMsg)

        ' ストリームに書き込むことが可能か調べる
        If ns.CanWrite Then
            ' サーバーにデータを送信
            ns.Write(sendBytes, 0, sendBytes.Length)

            ' サーバーから送られたデータを受信する
            Dim resBytes As Byte() = New Byte(client.ReceiveBufferSize) {}
            Dim resSize As Integer = ns.Read(resBytes, 0, client.ReceiveBufferSize)
            ' 受信したデータを文字列に変換
            Dim resMsg As String = Encoding.Default.GetString(resBytes, 0, resSize)

            If resMsg <> "" Then
                txtInfo.Text = txtInfo.Text + vbCrLf + resMsg
            End If
            ' 閉じる
            client.Close()
        End If
    End Sub

    Private Sub btnStart_Click(ByVal sender As System.Object, _
                               ByVal e As System.EventArgs) Handles btnStart.Click
        Dim client As New TcpClient()
        ' 制御サーバーに接続する
        client.Connect(txtHost.Text, ConPortNumber)

        ' NetworkStreamを取得する
        Dim ns As NetworkStream = client.GetStream()

        '送信するメッセージ
        Dim strMsg As String = "system_message /start/"
        Dim sendBytes As Byte() = Encoding.Default.GetBytes(strMsg)

        ' ストリームに書き込むことが可能か調べる
        If ns.CanWrite Then
            ' サーバーにデータを送信
            ns.Write(sendBytes, 0, sendBytes.Length)

            ' サーバーから送られたデータを受信する
            Dim resBytes As Byte() = New Byte(client.ReceiveBufferSize) {}
            Dim resSize As Integer = ns.Read(resBytes, 0, client.ReceiveBufferSize)
            ' 受信したデータを文字列に変換
            Dim resMsg As String = Encoding.Default.GetString(resBytes, 0, resSize)

            If resMsg <> "" Then
                txtInfo.Text = txtInfo.Text + vbCrLf + resMsg
            End If
            ' 閉じる
            client.Close()

            ' The label is set after any reply, without checking the reply's content.
            lblStatus.Text = "開始しています"
        End If
    End Sub

    Private Sub btnStop_Click(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs) Handles btnStop.Click
        Dim client As New TcpClient()
        ' 制御サーバーに接続する
        client.Connect(txtHost.Text, ConPortNumber)

        ' NetworkStreamを取得する
        Dim ns As NetworkStream = client.GetStream()

        '送信するメッセージ
        Dim strMsg As String = "system_message /stop/"
        Dim sendBytes As Byte() = Encoding.Default.GetBytes(strMsg)

        ' ストリームに書き込むことが可能か調べる
        If ns.CanWrite Then
            ' サーバーにデータを送信
            ns.Write(sendBytes, 0, sendBytes.Length)

            ' サーバーから送られたデータを受信する
            Dim resBytes As Byte() = New Byte(client.ReceiveBufferSize) {}
            Dim resSize As Integer = ns.Read(resBytes, 0, client.ReceiveBufferSize)
            ' 受信したデータを文字列に変換
            Dim resMsg As String = Encoding.Default.GetString(resBytes, 0, resSize)

            If resMsg <> "" Then
                txtInfo.Text = txtInfo.Text + vbCrLf + resMsg
            End If
            ' 閉じる
            client.Close()

            lblStatus.Text = "停止しています"
        End If
    End Sub

    ''' <summary>
    ''' Loads the file from disk on every call; the relative path resolves against the current
    ''' working directory. Returns the value of the first child of the first element with the tag
    ''' anywhere in the document, or "" when the tag is absent or empty.
    ''' </summary>
    Public Function GetXmlValue(ByVal sTagName As String) As String
        Dim xmlDoc As XmlDocument = New XmlDocument
        xmlDoc.Load(XMLFileName)

        Dim xmlElements As XmlNodeList = xmlDoc.GetElementsByTagName(sTagName)
        Dim sResult As String = ""
        If xmlElements.Count > 0 Then
            If Not xmlElements(0).FirstChild Is Nothing Then
                sResult = xmlElements(0).FirstChild.Value
            End If
        End If
        Return sResult
    End Function

    Private Function GetXml(ByVal sXMLString As String, ByVal sTagName As String) As String
        ' 指定されたタグの値を取得する
        '   sXMLString: XML文字列
        '   sTagName: 値を取得したいタグの値
        Dim xmlDoc As XmlDocument = New XmlDocument
        ' With no resolver, the parser does not fetch external DTDs or entities referenced by the
        ' received text.
        xmlDoc.XmlResolver = Nothing
        ' LoadXml throws if the reply is not well-formed XML.
        xmlDoc.LoadXml(sXMLString)

        Dim xmlElements As XmlNodeList = xmlDoc.GetElementsByTagName(sTagName)
        Dim sResult As String = ""
        If xmlElements.Count > 0 Then
            If Not xmlElements(0).FirstChild Is Nothing Then
                sResult = xmlElements(0).FirstChild.Value
            End If
        End If
        Return sResult
    End Function

    Private Sub WriteXML(ByVal sTagName As String, ByVal sTagValue As String)
        ' タグの値を書き込む
        If sTagName = "" Or sTagValue = "" Then Exit Sub

        Dim xmlDoc As XmlDocument = New XmlDocument
        xmlDoc.Load(XMLFileName)
        Dim xmlElement As XmlElement

        Dim xmlElements As XmlNodeList = xmlDoc.GetElementsByTagName(sTagName)
        If xmlElements.Count > 0 Then
            xmlElement = CType(xmlElements(0), XmlElement)
            Dim txtNode As XmlText = xmlDoc.CreateTextNode(sTagValue)
            ' RemoveAll drops the element's existing children and attributes, leaving the single
            ' new text node as its only content.
            xmlElement.RemoveAll()
            xmlElement.AppendChild(txtNode)
        Else
            xmlElement = xmlDoc.CreateElement(sTagName)
            Dim txtNode As XmlText = xmlDoc.CreateTextNode(sTagValue)
            xmlElement.AppendChild(txtNode)
            ' A new element is appended under the root, so the file must already have a root
            ' element.
            Dim rootelm As XmlElement = xmlDoc.DocumentElement
            rootelm.AppendChild(xmlElement)
        End If
        ' Save overwrites the file at the same relative path that Load read from.
        xmlDoc.Save(XMLFileName)
    End Sub

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        txtInfo.Text = ""
    End Sub
End Class
