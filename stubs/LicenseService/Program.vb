' Stand-in for the licence server that ValraFen (part 007) calls; it is not the real server. It
' listens on 127.0.0.1 where ValraFen's app.config points, and answers every SOAP 1.1 request, that
' is every operation of ValraFen's Services/ILicenseRegistration.vb, with a SOAP fault (code
' LICENSE_REFUSED). It never registers, renews, converts or activates anything.
' Start: mono LicenseService.exe [port]   (port 8733 by default, as in ValraFen's app.config)

Imports System.IO
Imports System.Net
Imports System.Security
Imports System.Text

Module Program

    Sub Main(ByVal args As String())
        Dim port As Integer = If(args.Length > 0, Integer.Parse(args(0)), 8733)
        Dim listener As HttpListener = StartListener(port)
        Console.WriteLine("Licence server stand-in on http://127.0.0.1:{0}/LicenseRegistration; it refuses every request. Enter stops it.", port)
        Console.ReadLine()
        listener.Close()
    End Sub

    ''' <summary>
    ''' Starts answering requests in the background until the listener is closed.
    ''' </summary>
    Friend Function StartListener(ByVal port As Integer) As HttpListener
        Dim listener As New HttpListener()
        listener.Prefixes.Add(String.Format("http://127.0.0.1:{0}/LicenseRegistration/", port))
        listener.Start()
        Dim worker As New Threading.Thread(Sub()
                                               While listener.IsListening
                                                   Try
                                                       Refuse(listener.GetContext())
                                                   Catch ex As ObjectDisposedException
                                                       ' Closed. Mono's HttpListener still reports IsListening after Close.
                                                       Exit While
                                                   Catch
                                                       ' A failed request ends only that request.
                                                   End Try
                                               End While
                                           End Sub)
        worker.IsBackground = True
        worker.Start()
        Return listener
    End Function

    ''' <summary>
    ''' Answers one request with a SOAP 1.1 fault naming the operation from its SOAPAction header.
    ''' </summary>
    Private Sub Refuse(ByVal context As HttpListenerContext)
        Using reader As New StreamReader(context.Request.InputStream)
            reader.ReadToEnd()
        End Using
        Dim operation As String = If(context.Request.Headers("SOAPAction"), "").Trim(""""c)
        operation = operation.Substring(operation.LastIndexOf("/"c) + 1)
        Console.WriteLine("Refused {0}", operation)

        Dim fault As String = "<s:Envelope xmlns:s=""http://schemas.xmlsoap.org/soap/envelope/""><s:Body><s:Fault>" &
            "<faultcode xmlns:a=""http://tempuri.org/"">a:LICENSE_REFUSED</faultcode>" &
            "<faultstring xml:lang=""en-US"">" & SecurityElement.Escape(operation) & " refused: this is a stand-in licence server.</faultstring>" &
            "</s:Fault></s:Body></s:Envelope>"
        Dim body As Byte() = Encoding.UTF8.GetBytes(fault)

        context.Response.StatusCode = 500
        context.Response.ContentType = "text/xml; charset=utf-8"
        context.Response.ContentLength64 = body.Length
        context.Response.OutputStream.Write(body, 0, body.Length)
        context.Response.Close()
    End Sub

End Module
