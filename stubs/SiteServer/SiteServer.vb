' Stand-in for the update web site (http://www.updates.example/): serves the files of a folder over HTTP on 127.0.0.1.
' The updater reaches it as its proxy (http_proxy=http://127.0.0.1:PORT), so a request names the full URL, and the
' URL's path names the file under the folder. Usage: mono SiteServer.exe FOLDER [PORT]; it prints the port it listens on.
Module SiteServer

    Sub Main(ByVal args As String())
        Dim listener As New TcpListener(IPAddress.Loopback, If(args.Length > 1, CInt(args(1)), 0))
        listener.Start()
        Console.WriteLine(CType(listener.LocalEndpoint, IPEndPoint).Port)
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim worker As New Threading.Thread(Sub() Serve(client, args(0)))
            worker.IsBackground = True
            worker.Start()
        Loop
    End Sub

    Private Sub Serve(ByVal client As TcpClient, ByVal folder As String)
        Try
            Using client
                Dim stream As NetworkStream = client.GetStream()
                Dim reader As New StreamReader(stream)
                Dim target As String = reader.ReadLine().Split(" "c)(1)
                Do While reader.ReadLine() <> ""       ' the request's headers
                Loop
                Dim urlPath As String = New Uri(New Uri("http://127.0.0.1/"), target).AbsolutePath
                Dim file As String = Path.Combine(folder, Uri.UnescapeDataString(urlPath).TrimStart("/"c))
                If Not IO.File.Exists(file) Then
                    Send(stream, "404 Not Found", 0)
                    Return
                End If
                Using content As FileStream = IO.File.OpenRead(file)
                    Send(stream, "200 OK", content.Length)
                    content.CopyTo(stream)
                End Using
            End Using
        Catch ex As IOException
            ' The client dropped the connection midway, as a cancelled download does: serve the next one.
        End Try
    End Sub

    Private Sub Send(ByVal stream As Stream, ByVal status As String, ByVal length As Long)
        Dim head As Byte() = Text.Encoding.ASCII.GetBytes("HTTP/1.0 " & status & vbCrLf & "Content-Length: " & length &
                                                          vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
        stream.Write(head, 0, head.Length)
    End Sub
End Module
