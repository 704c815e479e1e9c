' Stand-in for the helper web service (Helpers.asmx) and the licence web service
' (NetsimAccess.asmx), which can't be had here. It answers SOAP 1.1, document/literal and bare, on
' the SOAPAction header, for any host name, so that it can be given as the proxy too; clients
' reach it at 127.0.0.1. As a licence server it always refuses. Start: the port on the command
' line (default 8080).
Public Class ServiceStandIn

    Private ReadOnly listener As New HttpListener

    Public Shared Sub Main(ByVal args As String())
        Dim port As Integer = If(args.Length > 0, CInt(args(0)), 8080)
        Dim standIn As New ServiceStandIn(port)
        standIn.Start()
        Console.WriteLine("The web services' stand-in listens on port " & port)
        Thread.Sleep(Timeout.Infinite)
    End Sub

    Public Sub New(ByVal port As Integer)
        listener.Prefixes.Add("http://*:" & port & "/")
    End Sub

    Public Sub Start()
        listener.Start()
        Dim worker As New Thread(AddressOf Serve)
        worker.IsBackground = True
        worker.Start()
    End Sub

    Public Sub [Stop]()
        listener.Stop()
        listener.Close()
    End Sub

    Private Sub Serve()
        Try
            Do
                Answer(listener.GetContext())
            Loop
        Catch ex As Exception When Not listener.IsListening
        End Try
    End Sub

    Private Shared Sub Answer(ByVal context As HttpListenerContext)
        context.Request.InputStream.CopyTo(Stream.Null)
        Dim action As String = If(context.Request.Headers("SOAPAction"), "").Trim(""""c)
        Dim method As String = action.Substring(action.LastIndexOf("/"c) + 1)
        Dim ns As String = action.Remove(action.Length - method.Length).TrimEnd("/"c)
        Dim body As String
        Select Case method
            Case "testProxySettings"
                body = Result(method, ns, "true")
            Case "isAuthorizedForContent"
                body = Result(method, ns, "false")
            Case "isAuthorizedForContent2", "customerPurchasedProduct"
                body = Result(method, ns, "0")
            Case "activateProductNonBEE"
                body = Result(method, ns, "<Message>The activation is refused by the licence service.</Message>")
            Case Else
                context.Response.StatusCode = 500
                body = "<soap:Fault><faultcode>soap:Server</faultcode>" &
                    "<faultstring>The licence is refused by the licence service.</faultstring><detail /></soap:Fault>"
        End Select
        Dim reply As Byte() = Encoding.UTF8.GetBytes("<?xml version=""1.0"" encoding=""utf-8""?>" &
            "<soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/""><soap:Body>" &
            body & "</soap:Body></soap:Envelope>")
        context.Response.ContentType = "text/xml; charset=utf-8"
        context.Response.OutputStream.Write(reply, 0, reply.Length)
        context.Response.Close()
    End Sub

    Private Shared Function Result(ByVal method As String, ByVal ns As String, ByVal value As String) As String
        Return "<" & method & "Result xmlns=""" & ns & """>" & value & "</" & method & "Result>"
    End Function

End Class
