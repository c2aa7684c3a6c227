' Stand-in for the data server www.demo-data.example, which can't be had here.
' DataServer.exe PORT FOLDER answers each GET with the bytes of the file under FOLDER
' at the request's path, 404 where there is no such file. The program reaches it as
' its HTTP proxy (http_proxy=http://127.0.0.1:PORT), so it receives the full address.
Public Module DataServer
    Public Sub Main(ByVal args As String())
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://*:" + args(0) + "/")
        listener.Start()
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            Dim file As String = Path.Combine(args(1), context.Request.Url.AbsolutePath.TrimStart("/"c))
            If IO.File.Exists(file) Then
                Dim data() As Byte = IO.File.ReadAllBytes(file)
                context.Response.OutputStream.Write(data, 0, data.Length)
            Else
                context.Response.StatusCode = 404
            End If
            context.Response.Close()
        Loop
    End Sub
End Module
