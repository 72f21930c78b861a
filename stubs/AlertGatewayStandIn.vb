' Alert gateway stand-in. Not the real gateway, and nothing reaches a chat: an HTTP endpoint on
' 127.0.0.1:5000 that takes the SOAP 1.1 call SendTelegramMessage(iToken, iChatID, iString) of
' http://tempuri.org/ at /Service1.asmx, appends the chat id and the text as one UTF-8 line to the
' alert log, prints it, and answers with the alert's number in the log. Anything else gets a fault.
Public Class AlertGatewayStandIn
    Private ReadOnly LogPath As String
    Private ReadOnly Listener As New HttpListener()
    Private ReadOnly Tempuri As XNamespace = "http://tempuri.org/"

    Public Sub New(logPath As String)
        Me.LogPath = logPath
    End Sub

    Public Sub Start()
        Listener.Prefixes.Add("http://127.0.0.1:5000/")
        Listener.Prefixes.Add("http://alert-gateway.example:5000/")
        Listener.Start()
        Dim worker As New Thread(Sub()
                                     Do
                                         Answer(Listener.GetContext())
                                     Loop
                                 End Sub) With {.IsBackground = True}
        worker.Start()
    End Sub

    Private Sub Answer(context As HttpListenerContext)
        Dim body As XElement
        Try
            If context.Request.HttpMethod <> "POST" OrElse Not context.Request.Url.AbsolutePath.Equals("/Service1.asmx", StringComparison.OrdinalIgnoreCase) OrElse
               If(context.Request.Headers("SOAPAction"), "").Trim(""""c) <> "http://tempuri.org/SendTelegramMessage" Then
                Throw New InvalidOperationException("Unknown operation: " & context.Request.HttpMethod & " " & context.Request.Url.AbsolutePath)
            End If
            Dim request As XElement = XDocument.Load(context.Request.InputStream).Descendants(Tempuri + "SendTelegramMessage").Single()
            Dim chatId As String = request.Element(Tempuri + "iChatID").Value
            Dim text As String = request.Element(Tempuri + "iString").Value.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Replace(vbLf, " | ")
            Dim number As Integer
            SyncLock Listener
                File.AppendAllText(LogPath, chatId & vbTab & text & vbLf, New UTF8Encoding(False))
                number = File.ReadAllLines(LogPath).Length
            End SyncLock
            Console.WriteLine("alert " & number & " to " & chatId & ": " & text)
            body = <SendTelegramMessageResponse xmlns="http://tempuri.org/"><SendTelegramMessageResult><%= number %></SendTelegramMessageResult></SendTelegramMessageResponse>
        Catch ex As Exception When TypeOf ex Is InvalidOperationException OrElse TypeOf ex Is NullReferenceException OrElse TypeOf ex Is Xml.XmlException
            context.Response.StatusCode = 500
            body = <soap:Fault xmlns:soap="http://schemas.xmlsoap.org/soap/envelope/"><faultcode>soap:Client</faultcode><faultstring><%= ex.Message %></faultstring></soap:Fault>
        End Try
        Dim envelope As XElement = <soap:Envelope xmlns:soap="http://schemas.xmlsoap.org/soap/envelope/"><soap:Body><%= body %></soap:Body></soap:Envelope>
        Dim bytes As Byte() = New UTF8Encoding(False).GetBytes("<?xml version=""1.0"" encoding=""utf-8""?>" & envelope.ToString(SaveOptions.DisableFormatting))
        context.Response.ContentType = "text/xml; charset=utf-8"
        context.Response.ContentLength64 = bytes.Length
        context.Response.OutputStream.Write(bytes, 0, bytes.Length)
        context.Response.Close()
    End Sub
End Class
