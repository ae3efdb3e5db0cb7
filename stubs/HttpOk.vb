' Stand-in for the web pages that Connect fetches to check the network, which this machine can't
' reach: a proxy on 127.0.0.1 that answers every HTTP request with 200 and no body. The start
' command runs it (Stubs.exe PORT) and points http_proxy at it.
Module HttpOk
    Sub Main(ByVal Args() As String)
        Dim Listener As New System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, CInt(Args(0)))
        Listener.Start()
        Do
            Using Client As System.Net.Sockets.TcpClient = Listener.AcceptTcpClient()
                Dim Reader As New System.IO.StreamReader(Client.GetStream())
                Do While Reader.ReadLine() <> ""
                Loop
                Dim Reply() As Byte = System.Text.Encoding.ASCII.GetBytes("HTTP/1.0 200 OK" & vbCrLf & "Content-Length: 0" & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                Client.GetStream().Write(Reply, 0, Reply.Length)
            End Using
        Loop
    End Sub
End Module
