' Stand-in for the update server behind http://updates.example/: serves the files of a folder
' on 127.0.0.1. Clients reach it as their HTTP proxy (http_proxy=http://127.0.0.1:PORT).
' Usage: UpdateServer.exe FOLDER PORT
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Module UpdateServer
    Sub Main(ByVal args As String())
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(1)))
        listener.Start()
        Do
            Using client As TcpClient = listener.AcceptTcpClient(), stream As NetworkStream = client.GetStream()
                Dim reader As New StreamReader(stream, Encoding.ASCII)
                ' The request line names the whole URL, e.g. "GET http://updates.example/ver.txt HTTP/1.1".
                Dim request As String = reader.ReadLine()
                If request Is Nothing Then Continue Do
                Dim target As New Uri(New Uri("http://updates.example/"), request.Split(" "c)(1))
                Do While reader.ReadLine() <> ""
                Loop
                Dim file As String = Path.Combine(args(0), Uri.UnescapeDataString(target.AbsolutePath.TrimStart("/"c)))
                Dim found As Boolean = System.IO.File.Exists(file)
                Dim body As Byte() = If(found, System.IO.File.ReadAllBytes(file), New Byte() {})
                Dim status As String = If(found, "200 OK", "404 Not Found")
                Dim head As Byte() = Encoding.ASCII.GetBytes("HTTP/1.1 " & status & vbCrLf & "Content-Length: " & body.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                stream.Write(head, 0, head.Length)
                stream.Write(body, 0, body.Length)
            End Using
        Loop
    End Sub
End Module
