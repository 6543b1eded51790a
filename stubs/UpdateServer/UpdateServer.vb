' Stand-in for the vendor's update server, which cannot be reached here. It serves the file given
' on its command line (a JSON array of {Id, Name, Version}, as apps.json) to every GET, on the
' loopback prefix given, until the process is ended:
'     mono UpdateServer.exe http://127.0.0.1:8765/ stubs/apps.json
Public Module UpdateServer

    Public Sub Main(args As String())
        Serve(args(0), args(1))
    End Sub

    Public Sub Serve(prefix As String, jsonFile As String)
        Dim listener As New Net.HttpListener()
        listener.Prefixes.Add(prefix)
        listener.Start()
        Do
            Dim context = listener.GetContext()
            Dim body = IO.File.ReadAllBytes(jsonFile)
            context.Response.ContentType = "application/json"
            context.Response.OutputStream.Write(body, 0, body.Length)
            context.Response.Close()
        Loop
    End Sub

End Module
