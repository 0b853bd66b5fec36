' Stand-in for the map web service (the SOAP service of mapdb.InteropTest): getURL and latestVersion,
' answered from a folder of .pk3 files that it also serves for download.
' mono mapdb.exe [port, 8080] [folder, stubs/mapdb/maps] [latest version, 1.0.0.0]
Imports System.IO
Imports System.Net
Imports System.Threading
Imports System.Xml

Module MapService
    Dim sPort As String = "8080"
    Dim sMaps As String = "stubs/mapdb/maps"
    Dim sLatest As String = "1.0.0.0"

    Sub Main(ByVal args() As String)
        If args.Length > 0 Then sPort = args(0)
        If args.Length > 1 Then sMaps = args(1)
        If args.Length > 2 Then sLatest = args(2)

        Dim listener As New HttpListener
        listener.Prefixes.Add("http://127.0.0.1:" & sPort & "/")
        listener.Start()
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            Call New Thread(Sub() Serve(context)).Start()
        Loop
    End Sub

    Sub Serve(ByVal context As HttpListenerContext)
        Dim response As HttpListenerResponse = context.Response
        If context.Request.HttpMethod = "POST" Then
            Dim sBody As String
            Try
                Dim doc As New XmlDocument
                doc.Load(context.Request.InputStream)
                Dim soapCall As XmlNode = doc.SelectSingleNode("/*/*[local-name()='Body']/*")
                Dim sArg As String = soapCall.SelectSingleNode("*").InnerText
                Dim sResult As String
                If soapCall.NamespaceURI <> "http://soapinterop.org/" Then
                    Throw New Exception("Unknown call: " & soapCall.Name)
                ElseIf soapCall.LocalName = "getURL" Then
                    sResult = If(File.Exists(Path.Combine(sMaps, sArg)), "http://127.0.0.1:" & sPort & "/maps/" & sArg, "")
                ElseIf soapCall.LocalName = "latestVersion" Then
                    sResult = (New Version(sArg) >= New Version(sLatest)).ToString.ToLower
                Else
                    Throw New Exception("Unknown call: " & soapCall.Name)
                End If
                sBody = "<ns:" & soapCall.LocalName & "Response xmlns:ns=""http://soapinterop.org/""><return>" & System.Security.SecurityElement.Escape(sResult) & "</return></ns:" & soapCall.LocalName & "Response>"
            Catch ex As Exception
                response.StatusCode = 500
                sBody = "<soap:Fault><faultcode>soap:Client</faultcode><faultstring>" & System.Security.SecurityElement.Escape(ex.Message) & "</faultstring></soap:Fault>"
            End Try
            Dim data() As Byte = Text.Encoding.UTF8.GetBytes("<?xml version=""1.0"" encoding=""utf-8""?><soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/""><soap:Body>" & sBody & "</soap:Body></soap:Envelope>")
            response.ContentType = "text/xml; charset=utf-8"
            response.OutputStream.Write(data, 0, data.Length)
        Else
            Dim sFile As String = Path.Combine(sMaps, Path.GetFileName(context.Request.Url.LocalPath))
            If context.Request.Url.LocalPath.StartsWith("/maps/") AndAlso File.Exists(sFile) Then
                Dim data() As Byte = File.ReadAllBytes(sFile)
                response.ContentLength64 = data.Length
                For i As Integer = 0 To data.Length - 1 Step 65536
                    response.OutputStream.Write(data, i, Math.Min(65536, data.Length - i))
                    Thread.Sleep(100)
                Next
            Else
                response.StatusCode = 404
            End If
        End If
        response.Close()
    End Sub
End Module
