''' <summary>
''' Tests that tags are read from sample video files into APData, and that added files are stored
''' and grouped in the movie database. Each test starts in a directory from Fresh and works on
''' copies of the sample files, so no test changes the originals. The third test adds two episodes
''' and one file that is not a movie. It reopens the database, reads the saved records back, and
''' then grows one record to check that it does not spill into the next one.
''' </summary>
Public Class TagTests

    <Fact>
    Public Sub ReadAP_GivesEveryTagOfAMovie()
        Dim dir As String = Fresh()
        Dim apd As APData = ReadAP(Copy("MOVIE.M4V", dir))

        Assert.Equal({"Test Movie", "Ann Actor", "2001", "Drama", "A short one.", "A longer description.", "Movie", "R"},
                     {apd.Title, apd.Actors, apd.MovieDate, apd.Genre, apd.ShortDescription, apd.LongDescription, apd.Kind, apd.Rating})
        Assert.True(apd.HD)
        Assert.Equal(12345, apd.CNID)
        Assert.Equal("Ann Actor, Bob Player", apd.Cast)
        Assert.Equal("Dee Rector", apd.Director)
        Assert.Equal(New Size(40, 60), apd.Cover.Size)
        Assert.Equal({"Opening", "Middle", "Ending"}, apd.Chapters.Select(Function(c) c.title))
        Assert.Equal({1, 2, 3}, apd.Chapters.Select(Function(c) c.number))
        ' The chapter lengths 4.0 + 3.5 + 2.5 add up to 10.0, which is the total duration checked
        ' on the next line.
        Assert.Equal({4.0, 3.5, 2.5}, apd.Chapters.Select(Function(c) c.duration.TotalSeconds))
        Assert.Equal(10.0, apd.duration.TotalSeconds)
    End Sub

    <Fact>
    Public Sub ReadAP_GivesTheTVTags_AndTheFileNameForATitle()
        Dim dir As String = Fresh()
        Dim ep As APData = ReadAP(Copy("EPISODE9.M4V", dir))
        Assert.Equal({"TV Show", "Test Show", "S1E9", "TestNet", "TV-PG"}, {ep.Kind, ep.TVShow, ep.TVEpisodeID, ep.TVNetwork, ep.Rating})
        Assert.Equal({1, 9}, {ep.TVSeason, ep.TVEpisode})

        Dim untagged As APData = ReadAP(Copy("NOTAGS.MP4", dir))
        ' A file with no tags still gets a title, taken from the end of its file name, the default
        ' kind "Movie", and no cover.
        Assert.EndsWith("NOTAGS", untagged.Title)
        Assert.Equal("Movie", untagged.Kind)
        Assert.Null(untagged.Cover)
    End Sub

    <Fact>
    Public Sub AddMovie_GroupsEpisodesInOneSeason_AndRefusesAFileThatIsNoMovie()
        Dim dir As String = Fresh()
        NewDatabase(dir & "ADD.MXA")
        AddMovie(Copy("EPISODE2.M4V", dir))
        AddMovie(Copy("EPISODE9.M4V", dir))
        AddMovie(Copy("NOTMOVIE.MP4", dir))

        Assert.Equal({"Test Show Season 1"}, Listed())
        ' Only one line is listed, while the season count is two: both episodes sit under a single
        ' season line.
        Assert.Equal(2, SeasonCount())
        Assert.Contains("NOTMOVIE.MP4 could not be opened.", Status())
        Assert.Contains("NOTMOVIE.MP4 is not a valid movie file.", Status())
        ' Three entries means the two episodes plus the season entry that is looked up below; the
        ' file that is not a movie adds none.
        Assert.Equal(3, index.Count)

        ' The season keeps a record of its own over two saves, and each episode keeps its own.
        Reopen()
        IDXDirty = True
        Reopen()
        Dim season As IDXData = index(GetVirtTVShowIndex("Test Show", "1"))
        CheckAPD(season)
        Assert.Equal("Test Show", season.apd.Title)
        Dim records As New List(Of String)
        ' Each episode's record is read straight from brDB at its apdOffset, so the check is on
        ' the bytes that were saved and not on a value held in memory.
        For Each episode As IDXData In index.Cast(Of IDXData)().Where(Function(i) i.key.StartsWith("1"))
            Dim record As New APData
            record.ReadAt(brDB, episode.apdOffset)
            records.Add(record.Title & " " & record.TVEpisode)
        Next
        ' The records are sorted so index order does not matter; each string is the title and then
        ' the episode number, as in "Episode 9 9".
        Assert.Equal({"Episode 2 2", "Episode 9 9"}, records.OrderBy(Function(r) r))

        ' An import records its record's own length, so a record grown by a byte moves rather than
        ' overwrite the season's record after it.
        Dim grown As IDXData = index(0)
        CheckAPD(grown, True)
        ' Adding one character to Filename makes this record one byte longer than the length
        ' recorded at import.
        grown.apd.Filename &= "X"
        grown.status = IDXStatus.dirty
        ' The changed entry is stored back into index(0), so the dirty version is what the next
        ' Reopen saves.
        index(0) = grown
        Reopen()
        season = index(GetVirtTVShowIndex("Test Show", "1"))
        CheckAPD(season)
        Assert.Equal("Test Show", season.apd.Title)
    End Sub

End Class
