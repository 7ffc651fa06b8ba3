' Stand-in for iTunes and its COM type libraries (iTunesLib, ITDETECTORLib), which this machine
' lacks. It keeps a plain library of tracks in a text file whose path the environment variable
' ITUNES_LIBRARY names, one track a line: name, kind, location, played count, played date, split
' by tabs. The file is read when iTunesApp is made and written back on each change. Only the
' members that the program calls are here.
Imports System.Collections.Generic
Imports System.Globalization
Imports System.IO

Namespace iTunesLib

    ''' <summary>
    ''' The constructor here only reads the text file named by ITUNES_LIBRARY, unlike iTunes, whose
    ''' application object starts or attaches to a running iTunes.
    ''' </summary>
    Public Class iTunesApp
        Friend ReadOnly Tracks As New List(Of IITTrack)
        Private ReadOnly libraryFile As String = Environment.GetEnvironmentVariable("ITUNES_LIBRARY")

        Public ReadOnly Property LibraryPlaylist As IITLibraryPlaylist
        Public ReadOnly Property Sources As IITSourceCollection

        Public Sub New()
            If Not String.IsNullOrEmpty(libraryFile) AndAlso File.Exists(libraryFile) Then
                For Each line As String In File.ReadAllLines(libraryFile)
                    Dim f() As String = line.Split(ControlChars.Tab)
                    If f.Length < 5 Then Continue For
                    Dim t As New IITTrack(Me, f(0), f(1), f(2))
                    t.count = Integer.Parse(f(3), CultureInfo.InvariantCulture)
                    t.played = DateTime.Parse(f(4), CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind)
                    Tracks.Add(t)
                Next
            End If
            LibraryPlaylist = New IITLibraryPlaylist(Me)
            Dim library As New IITSource("Library")
            library.Playlists.Add(New IITPlaylist("Movies", New IITTrackCollection(Me, "Movie")))
            library.Playlists.Add(New IITPlaylist("TV Shows", New IITTrackCollection(Me, "TV Show")))
            Sources = New IITSourceCollection From {library}
        End Sub

        Friend Sub Save()
            If String.IsNullOrEmpty(libraryFile) Then Return
            Dim lines As New List(Of String)
            For Each t As IITTrack In Tracks
                lines.Add(String.Join(ControlChars.Tab, t.Name, t.Kind, t.Location,
                                      t.count.ToString(CultureInfo.InvariantCulture),
                                      t.played.ToString("o", CultureInfo.InvariantCulture)))
            Next
            File.WriteAllLines(libraryFile, lines)
        End Sub
    End Class

    Public Class IITTrack
        Private ReadOnly app As iTunesApp
        Friend count As Integer
        Friend played As DateTime

        Public ReadOnly Property Name As String
        Public ReadOnly Property Kind As String
        Public ReadOnly Property Location As String

        Friend Sub New(app As iTunesApp, name As String, kind As String, location As String)
            Me.app = app
            Me.Name = name
            Me.Kind = kind
            Me.Location = location
        End Sub

        Public Property PlayedCount As Integer
            Get
                Return count
            End Get
            Set(value As Integer)
                count = value
                app.Save()
            End Set
        End Property

        Public Property PlayedDate As DateTime
            Get
                Return played
            End Get
            Set(value As DateTime)
                played = value
                app.Save()
            End Set
        End Property

        Public Sub Delete()
            app.Tracks.Remove(Me)
            app.Save()
        End Sub
    End Class

    ''' <summary>
    ''' IITOperationStatus has no members here, unlike iTunes, whose status object reports
    ''' InProgress and the Tracks that were added.
    ''' </summary>
    Public Class IITOperationStatus
    End Class

    Public Class IITLibraryPlaylist
        Private ReadOnly app As iTunesApp

        Friend Sub New(app As iTunesApp)
            Me.app = app
        End Sub

        ' The new track is named after the file without its extension; a file under a
        ' "TV Shows" folder is a TV show, any other a movie.
        Public Function AddFile(filePath As String) As IITOperationStatus
            Dim kind As String = If(filePath.Replace("/", "\").Contains("\TV Shows\"), "TV Show", "Movie")
            app.Tracks.Add(New IITTrack(app, Path.GetFileNameWithoutExtension(filePath.Replace("\", "/")), kind, filePath))
            app.Save()
            Return New IITOperationStatus
        End Function

        ''' <summary>
        ''' AddTrack here only casts its argument and returns it, unlike iTunes, which adds the
        ''' track to the playlist and returns the new track.
        ''' </summary>
        Public Function AddTrack(track As Object) As IITTrack
            Return DirectCast(track, IITTrack)
        End Function
    End Class

    Public Class IITTrackCollection
        Private ReadOnly app As iTunesApp
        Private ReadOnly kind As String

        Friend Sub New(app As iTunesApp, kind As String)
            Me.app = app
            Me.kind = kind
        End Sub

        Public Function ItemByName(name As String) As IITTrack
            Return app.Tracks.Find(Function(t) t.Kind = kind AndAlso String.Equals(t.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function
    End Class

    Public Class IITPlaylist
        Public ReadOnly Property Name As String
        Public ReadOnly Property Tracks As IITTrackCollection

        Friend Sub New(name As String, tracks As IITTrackCollection)
            Me.Name = name
            Me.Tracks = tracks
        End Sub
    End Class

    Public Class IITPlaylistCollection
        Inherits List(Of IITPlaylist)

        Public Function ItemByName(name As String) As IITPlaylist
            Return Find(Function(p) p.Name = name)
        End Function
    End Class

    Public Class IITSource
        Public ReadOnly Property Name As String
        Public ReadOnly Property Playlists As New IITPlaylistCollection

        Friend Sub New(name As String)
            Me.Name = name
        End Sub
    End Class

    Public Class IITSourceCollection
        Inherits List(Of IITSource)
    End Class

End Namespace

Namespace ITDETECTORLib

    ' The stand-in library is always there.
    Public Class iTunesDetector
        Public ReadOnly Property IsiTunesAvailable As Boolean
            Get
                Return True
            End Get
        End Property
    End Class

End Namespace
