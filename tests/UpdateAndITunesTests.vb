Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

''' <summary>
''' Tests the web page reader, the update check and file archiving against a one-shot local HTTP
''' server and a text library file.
''' </summary>
Public Class UpdateAndITunesTests

    ''' <summary>Answers one request on 127.0.0.1 with the page, whatever was asked; gives the port.</summary>
    Private Function ServeOnce(ByVal page As String) As Integer
        ' Port 0 lets the system pick a free port, which is read back from LocalEndpoint once the
        ' listener has started.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim t As New Thread(Sub()
                                Using client As TcpClient = listener.AcceptTcpClient(), s As NetworkStream = client.GetStream()
                                    Dim buffer(4095) As Byte
                                    ' The request is read once and never looked at, so any path or
                                    ' proxied URL gets the same page.
                                    s.Read(buffer, 0, buffer.Length)
                                    Dim body() As Byte = Encoding.UTF8.GetBytes(page)
                                    ' Content-Length counts UTF-8 bytes, not characters, to match
                                    ' the body written below.
                                    Dim head() As Byte = Encoding.ASCII.GetBytes("HTTP/1.1 200 OK" & vbCrLf & "Content-Length: " & body.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                                    s.Write(head, 0, head.Length)
                                    s.Write(body, 0, body.Length)
                                End Using
                                ' The listener stops after one reply, so each server answers
                                ' exactly one request.
                                listener.Stop()
                            End Sub)
        ' A background thread does not keep the test process alive if nothing ever connects.
        t.IsBackground = True
        t.Start()
        Return CType(listener.LocalEndpoint, IPEndPoint).Port
    End Function

    <Fact>
    Public Sub GetWebPage_ReadsTheTags_PassingOverAnUnknownOne()
        ' The HTML comment between the tags is expected to be passed over, as the reads checked
        ' below show.
        Dim port As Integer = ServeOnce("<Version>210</Version><!-- note --><RTF>{\rtf1 Notes}</RTF>")
        Dim gwp As New getWebPage("http://127.0.0.1:" & port & "/downloads/MovieLibraryVersion.php")
        Dim read As New List(Of String)
        While gwp.Read
            read.Add(gwp.tag & "=" & gwp.value)
        End While

        Assert.True(gwp.valid)
        Assert.Equal({"Version=210", "RTF={\rtf1 Notes}"}, read)
        Dim unreachable As New getWebPage("http://127.0.0.1:1/none")
        Assert.False(unreachable.valid)
        Assert.False(unreachable.Read())
    End Sub

    <Fact>
    Public Sub LookForUpdates_LogsThatTheVersionIsCurrent()
        Fresh()
        Dim port As Integer = ServeOnce("<Version>209</Version><RTF>{\rtf1 Notes}</RTF>")
        Dim proxy As IWebProxy = WebRequest.DefaultWebProxy
        ' The default proxy points at the one-shot server, so whatever URL LookForUpdates asks for
        ' gets this page; Finally puts the old proxy back for the other tests.
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:" & port)
        Try
            LookForUpdates(True)
        Finally
            WebRequest.DefaultWebProxy = proxy
        End Try
        ' The served version 209 is shown as "2.09".
        Assert.Contains("Version 2.09 is current", Status())
    End Sub

    <Fact>
    Public Sub Archive_MovesTheFile_AndITunesHoldsTheTrackAtItsNewPlace()
        Dim dir As String = Fresh()
        Dim movie As String = dir & "TEST MOVIE.M4V"
        File.Copy(Path.Combine(DataDir, "MOVIE.M4V"), movie)
        Dim library As String = dir & "ITUNES.TXT"
        ' The library holds one tab-separated track: name, kind, path, a "0" field and a
        ' timestamp.
        File.WriteAllText(library, "Test Movie" & vbTab & "Movie" & vbTab & movie & vbTab & "0" & vbTab & "2020-01-01T00:00:00" & vbLf)
        Environment.SetEnvironmentVariable("ITUNES_LIBRARY", library)
        NewDatabase(dir & "ARCHIVE.MXA")
        AddMovie(movie)
        updateiTunes = True
        Directory.CreateDirectory(dir & "ARCHIVE")
        Dim idx As IDXData = LVItoIDX(Entry("Test Movie").Tag)

        ' BackupFile is private, so it is reached through CallPrivate with the entry, a target
        ' folder that ends in a backslash, and True.
        CallPrivate(MainWindow(), "BackupFile", idx, dir & "ARCHIVE\", True)

        Dim moved As String = dir & "ARCHIVE\TEST MOVIE.M4V"
        Assert.False(File.Exists(movie))
        Assert.True(File.Exists(dir & "ARCHIVE/TEST MOVIE.M4V"))
        Dim track() As String = File.ReadAllLines(library).Single().Split(ControlChars.Tab)
        ' After the move, the track's name is upper case, its path is the new one and its fourth
        ' field has gone from "0" to "1".
        Assert.Equal({"TEST MOVIE", "Movie", moved, "1"}, track.Take(4))
        Assert.Equal(Date.Today, Date.Parse(track(4)).Date)
        ' After Reopen, the saved entry must hold the moved path, and refreshing it must find the
        ' file there.
        Reopen()
        Assert.Equal(moved, LVItoIDX(Entry("Test Movie").Tag).apd.Filename)
        SelectOnly("Test Movie")
        CallPrivate(MainWindow(), "cmnuRefresh_Click", MainWindow(), EventArgs.Empty)
        Assert.DoesNotContain("could not be opened", Status())
    End Sub

End Class
