' Stand-in for the update server that LookForUpdates and InstallUpdates reach. It listens on
' 127.0.0.1 as the proxy that http_proxy and https_proxy name, so the program never reaches the
' internet: a GET with an absolute address is answered at once; a CONNECT (https) is answered with
' TLS under the certificate made at start, and the GET inside it is answered the same way.
' It serves /downloads/MovieLibraryVersion.php from version.txt (the version times 100) and
' notes.rtf in its data folder, and /downloads/MovieLibrarySetup.msi, a placeholder file there.
' Usage: UpdateServer.exe port data-folder certificate.pfx
Imports System.IO
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Security.Cryptography.X509Certificates
Imports System.Text
Imports System.Threading

Module UpdateServer
    Private dataDir As String
    Private certificate As X509Certificate2

    Sub Main(ByVal args As String())
        dataDir = args(1)
        certificate = New X509Certificate2(args(2), "")
        Dim listener As New TcpListener(Net.IPAddress.Loopback, Integer.Parse(args(0)))
        listener.Start()
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim t As New Thread(Sub() Serve(client))
            t.IsBackground = True
            t.Start()
        Loop
    End Sub

    Private Sub Serve(ByVal client As TcpClient)
        Try
            Using client
                Dim stream As Stream = client.GetStream()
                Dim request() As String = ReadHead(stream).Split(" "c)
                If request(0) = "CONNECT" Then
                    Send(stream, "HTTP/1.1 200 Connection established" & vbCrLf & vbCrLf)
                    Dim ssl As New SslStream(stream)
                    ssl.AuthenticateAsServer(certificate)
                    stream = ssl
                    request = ReadHead(stream).Split(" "c)
                End If
                Answer(stream, New Uri(New Uri("http://localhost/"), request(1)).AbsolutePath)
                stream.Flush()
            End Using
        Catch ex As Exception
            Console.Error.WriteLine(ex.Message)
        End Try
    End Sub

    ' The request's head up to the blank line; its first line is returned.
    Private Function ReadHead(ByVal stream As Stream) As String
        Dim head As New StringBuilder
        Do
            Dim b As Integer = stream.ReadByte()
            If b = -1 Then Exit Do
            head.Append(ChrW(b))
        Loop Until head.ToString().EndsWith(vbCrLf & vbCrLf)
        Return head.ToString().Split(ControlChars.Cr)(0)
    End Function

    Private Sub Answer(ByVal stream As Stream, ByVal path As String)
        Dim body() As Byte
        Select Case path
            Case "/downloads/MovieLibraryVersion.php"
                body = Encoding.UTF8.GetBytes("<Version>" & File.ReadAllText(IO.Path.Combine(dataDir, "version.txt")).Trim() & "</Version>" &
                                              "<RTF>" & File.ReadAllText(IO.Path.Combine(dataDir, "notes.rtf")) & "</RTF>")
            Case "/downloads/MovieLibrarySetup.msi"
                body = File.ReadAllBytes(IO.Path.Combine(dataDir, "MovieLibrarySetup.msi"))
            Case Else
                Send(stream, "HTTP/1.1 404 Not Found" & vbCrLf & "Content-Length: 0" & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                Return
        End Select
        Console.WriteLine("Served " & path)
        Send(stream, "HTTP/1.1 200 OK" & vbCrLf & "Content-Length: " & body.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
        stream.Write(body, 0, body.Length)
    End Sub

    Private Sub Send(ByVal stream As Stream, ByVal text As String)
        Dim bytes() As Byte = Encoding.ASCII.GetBytes(text)
        stream.Write(bytes, 0, bytes.Length)
    End Sub
End Module
