' Stand-in for the vendor's licence server (the AAS, AGK2 and AVS web services) and for the two
' probe addresses, on this machine only: http://localhost:PORT/ (48080 unless a port is given).
' A plain GET answers 200. The five SOAP 1.1 operations ALWAYS REFUSE: it has no key, accepts
' none and has no switch that accepts one.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Xml.Linq

Module LicenseServer
    Private Const ServiceNamespace As String = "http://www.licensing-service.example/"

    ' The refusal each operation answers: GateCheck knows "'0'", KeyCheck and DeactCheck know 25
    ' ("Please check your Registration Key"), Validate treats ValSvc false and VerSvc "0" as failed.
    Private ReadOnly Refusals As New Dictionary(Of String, String) From {
        {"InvokeGateKeeper", "'0'"}, {"ActSvc", "25"}, {"DeactSvc", "25"}, {"ValSvc", "false"}, {"VerSvc", "0"}}

    Sub Main(ByVal args() As String)
        Dim port As String = If(args.Length > 0, args(0), "48080")
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://localhost:" & port & "/")
        listener.Start()
        Console.WriteLine("Licence server stand-in listening on http://localhost:" & port & "/")
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            Try
                Answer(context)
            Catch ex As Exception
                Console.WriteLine(ex.Message)
            Finally
                context.Response.Close()
            End Try
        Loop
    End Sub

    Private Sub Answer(ByVal context As HttpListenerContext)
        Dim action As String = context.Request.Headers("SOAPAction")
        Dim body As String = "OK"
        context.Response.ContentType = "text/plain"
        If context.Request.HttpMethod = "POST" AndAlso action IsNot Nothing Then
            Dim operation As String = action.Trim(""""c)
            operation = operation.Substring(operation.LastIndexOf("/"c) + 1)
            If Not Refusals.ContainsKey(operation) Then
                context.Response.StatusCode = 500
                body = "Unknown operation"
            Else
                Dim ns As XNamespace = ServiceNamespace
                Dim soap As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
                body = New XElement(soap + "Envelope", New XElement(soap + "Body",
                           New XElement(ns + (operation & "Response"), New XElement(ns + (operation & "Result"), Refusals(operation))))).ToString()
                context.Response.ContentType = "text/xml; charset=utf-8"
            End If
            Console.WriteLine(operation & ": refused")
        End If
        Dim bytes() As Byte = Encoding.UTF8.GetBytes(body)
        context.Response.OutputStream.Write(bytes, 0, bytes.Length)
    End Sub
End Module
