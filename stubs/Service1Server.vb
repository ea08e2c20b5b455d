' Stand-in for the Service1.asmx web service that ReproductorUI.Variables.Service1 calls: it answers
' the SOAP 1.1 operation hola (http://tempuri.org/, document/literal, wrapped) with a greeting.
Imports System.IO
Imports System.Net
Imports System.Security

Public Class Service1Server
    Public Const DefaultPrefix As String = "http://localhost:36813/"

    Public Shared Sub Main(args As String())
        Start(DefaultPrefix, If(args.Length > 0, args(0), "Hola"))
        Console.WriteLine("Service1 stand-in at " & DefaultPrefix & "Service1.asmx, until stopped")
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    Public Shared Function Start(prefix As String, greeting As String) As HttpListener
        Dim listener As New HttpListener()
        listener.Prefixes.Add(prefix)
        listener.Start()
        Dim worker As New Threading.Thread(Sub() Serve(listener, greeting)) With {.IsBackground = True}
        worker.Start()
        Return listener
    End Function

    Private Shared Sub Serve(listener As HttpListener, greeting As String)
        Do
            Dim context As HttpListenerContext
            Try
                context = listener.GetContext()
            Catch ex As Exception When Not listener.IsListening
                Return
            End Try
            Dim request = context.Request
            Dim response = context.Response
            Using reader As New StreamReader(request.InputStream)
                reader.ReadToEnd()
            End Using
            If request.HttpMethod = "POST" AndAlso request.Url.AbsolutePath = "/Service1.asmx" AndAlso
                    (If(request.Headers("SOAPAction"), "")).Trim(""""c) = "http://tempuri.org/hola" Then
                Dim body = Text.Encoding.UTF8.GetBytes(
                    "<?xml version=""1.0"" encoding=""utf-8""?>" &
                    "<soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/""><soap:Body>" &
                    "<holaResponse xmlns=""http://tempuri.org/""><holaResult>" & SecurityElement.Escape(greeting) &
                    "</holaResult></holaResponse></soap:Body></soap:Envelope>")
                response.ContentType = "text/xml; charset=utf-8"
                response.OutputStream.Write(body, 0, body.Length)
            Else
                ' Anything other than a POST of hola to /Service1.asmx gets a bare 500 with an
                ' empty body here, whereas a real ASMX service returns a SOAP fault envelope, or a
                ' help page for GET.
                response.StatusCode = 500
            End If
            response.Close()
        Loop
    End Sub
End Class
