Imports System.Xml

Public Class FileJobsTests

    ''' <summary>
    ''' One movie and two episodes of one season, which list as Test Movie and Test Show Season 1.
    ''' </summary>
    Private Function Library(ByVal dir As String) As mainForm
        Return Imported(dir, "MOVIE.M4V", "EPISODE2.M4V", "EPISODE9.M4V")
    End Function

    <Fact>
    Public Sub ExportTab_WritesTheChosenFields_WithOrWithoutEpisodes()
        Dim dir As String = Fresh()
        Dim f As mainForm = Library(dir)
        ' Fields 2, 8 and 19 give the header Title, Date, Flags; in a data row the flags field
        ' spreads over four True/False columns.
        For Each field As Integer In {2, 8, 19}
            exportFields.Add(field, CStr(field))
        Next

        ' Without episodes the file holds the header, the movie and the season, three lines;
        ' turning exportEpisodes on makes it four.
        CallPrivate(f, "ExportTab", dir & "SEASONS.TXT")
        exportEpisodes = True
        CallPrivate(f, "ExportTab", dir & "EPISODES.TXT")

        Dim seasons() As String = File.ReadAllLines(dir & "SEASONS.TXT")
        Assert.Equal("Title" & vbTab & "Date" & vbTab & "Flags" & vbTab, seasons(0))
        Assert.Equal(3, seasons.Length)
        Assert.StartsWith("Test Movie" & vbTab & "2001" & vbTab & "False" & vbTab & "False" & vbTab & "False" & vbTab & "True" & vbTab, seasons(1))
        Assert.Equal(4, File.ReadAllLines(dir & "EPISODES.TXT").Length)
    End Sub

    <Fact>
    Public Sub Export_OverwritesAnExistingFileOnlyAfterYes()
        Dim dir As String = Fresh()
        Dim f As mainForm = Library(dir)
        exportFields.Add(2, "2")
        File.WriteAllText(dir & "OLD.TXT", "old")

        ' The dialog picks an existing file. Answered No, the file keeps its text and the export
        ' is logged as canceled; answered Yes, the export's header replaces it.
        WhenAsked("Export Selected Movies", "Open", dir & "OLD.TXT")
        WhenAsked("MovieLibrary", "No")
        f.mnuExport.PerformClick()
        Assert.Equal("old", File.ReadAllText(dir & "OLD.TXT"))
        Assert.Contains("Export canceled.", Status())

        WhenAsked("Export Selected Movies", "Open", dir & "OLD.TXT")
        WhenAsked("MovieLibrary", "Yes")
        f.mnuExport.PerformClick()
        Assert.Equal("Title" & vbTab, File.ReadAllLines(dir & "OLD.TXT")(0))
    End Sub

    <Fact>
    Public Sub ExportXML_WritesAMovieElementForEachEpisode()
        Dim dir As String = Fresh()
        Dim f As mainForm = Library(dir)
        ' With only fields 2 and 14, each Movie element has Title and TVEpisodeNum, one for each
        ' episode and one for the movie, and no Date.
        exportFields.Add(2, "2")
        exportFields.Add(14, "14")

        CallPrivate(f, "ExportXML", dir & "LIST.XML")

        Dim xd As New XmlDocument
        xd.Load(dir & "LIST.XML")
        Dim titles = xd.SelectNodes("/Movies/Movie/Title").Cast(Of XmlNode)().Select(Function(n) n.InnerText)
        Assert.Equal({"Episode 2", "Episode 9", "Test Movie"}, titles.OrderBy(Function(s) s))
        Assert.Equal(3, xd.SelectNodes("/Movies/Movie/TVEpisodeNum").Count)
        Assert.Null(xd.SelectSingleNode("/Movies/Movie/Date"))
    End Sub

    <Fact>
    Public Sub BackupFile_CopiesAsTheOverwritePreferenceSays_InTheITunesLayout()
        Dim dir As String = Fresh()
        Dim f As mainForm = Library(dir)
        Dim movie As IDXData = LVItoIDX(Entry("Test Movie").Tag)
        ' GetAllEpisodes gives index positions for the season; position 1 is looked up in index,
        ' and the later assert expects its file to be EPISODE2.M4V.
        Dim episode As IDXData = index(GetAllEpisodes(LVItoIDX(Entry("Test Show Season 1").Tag))(1))
        CheckAPD(episode, True)
        Directory.CreateDirectory(dir & "BACKUP")
        Dim target As String = dir & "BACKUP/MOVIE.M4V"

        ' The copy lands in the target folder under the file's own name.
        CallPrivate(f, "BackupFile", movie, dir & "BACKUP\", False)
        Assert.True(File.Exists(target))
        File.WriteAllText(target, "old")
        ' overwrite 2 leaves an existing copy as it is; overwrite 1 replaces it, shown by its
        ' length matching the source again.
        overwrite = 2
        CallPrivate(f, "BackupFile", movie, dir & "BACKUP\", False)
        Assert.Equal("old", File.ReadAllText(target))
        overwrite = 1
        CallPrivate(f, "BackupFile", movie, dir & "BACKUP\", False)
        Assert.Equal(New FileInfo(dir & "MOVIE.M4V").Length, New FileInfo(target).Length)
        ' A target that is the file itself is left as it is.
        CallPrivate(f, "BackupFile", movie, dir, False)
        Assert.Equal(New FileInfo(target).Length, New FileInfo(dir & "MOVIE.M4V").Length)
        Assert.Contains("is the file itself", Status())

        ' With autoITunes on, a movie is copied under Movies and an episode under TV Shows and its
        ' show's name.
        autoITunes = True
        CallPrivate(f, "BackupFile", movie, dir & "BACKUP\", False)
        CallPrivate(f, "BackupFile", episode, dir & "BACKUP\", False)
        Assert.True(File.Exists(dir & "BACKUP/Movies/MOVIE.M4V"))
        Assert.True(File.Exists(dir & "BACKUP/TV Shows/Test Show/EPISODE2.M4V"))

        ' A missing source is reported in the status log and nothing is copied.
        File.Delete(dir & "MOVIE.M4V")
        CallPrivate(f, "BackupFile", movie, dir & "BACKUP\", False)
        Assert.Contains(dir & "MOVIE.M4V does not exist.", Status())
    End Sub

    <Fact>
    Public Sub Cancel_StopsAnImportOfAFolder()
        Dim dir As String = Fresh()
        Dim f As mainForm = MainWindow()
        NewDatabase(dir & "CANCEL.MXA")
        ' Two folders deep on both sides, so a cancel in one stops the other too, whichever comes first.
        Directory.CreateDirectory(dir & "IN/A/B")
        Directory.CreateDirectory(dir & "IN/C/D")
        Copy("MOVIE.M4V", dir & "IN/A/B/")
        Copy("EPISODE2.M4V", dir & "IN/A/B/")
        Copy("EPISODE9.M4V", dir & "IN/C/D/")
        ' The first import is cancelled when a new file is reported, after one file is added;
        ' importing the same folder again adds the other two, three entries in all with keys
        ' starting 0 or 1.
        CancelOnceShown("New file:", f.mnuImportFolder, dir & "IN")
        Assert.Contains("Added 1 files", Status())

        WhenAsked("Browse For Folder", "OK", dir & "IN")
        f.mnuImportFolder.PerformClick()
        Assert.Contains("Added 2 files", Status())
        Assert.Equal(3, index.Cast(Of IDXData)().Count(Function(i) i.key.StartsWith("0") OrElse i.key.StartsWith("1")))
    End Sub

    <Fact>
    Public Sub Cancel_StopsABackup()
        Dim dir As String = Fresh()
        Dim f As mainForm = Library(dir)
        Directory.CreateDirectory(dir & "BACKUP")
        File.WriteAllText(dir & "BACKUP/MOVIE.M4V", "old")
        overwrite = 2
        ' With an existing MOVIE.M4V and overwrite 2, the backup reports a skipped copy, and
        ' cancelling there keeps the episodes from being copied: the folder holds only the old
        ' file.
        CancelOnceShown("copy skipped", f.mnuBackup, dir & "BACKUP")

        Assert.Equal({"Test Movie", "Test Show Season 1"}, Listed())
        Assert.Equal({dir & "BACKUP/MOVIE.M4V"}, Directory.GetFiles(dir & "BACKUP"))
    End Sub

    <Fact>
    Public Sub FixDB_RemovesStrayCommasInGenres_AndSaves()
        Dim dir As String = Fresh()
        Dim f As mainForm = Library(dir)
        Dim idx As IDXData = LVItoIDX(Entry("Test Movie").Tag)
        ' The genre is changed in memory only; FixDB must clean it to Drama,Comedy and save it,
        ' which the read after Reopen checks.
        idx.apd.Genre = "Drama,,Comedy,"

        f.mnuFixDB.PerformClick()
        Reopen()

        Assert.Equal("Drama,Comedy", LVItoIDX(Entry("Test Movie").Tag).apd.Genre)
    End Sub

    <Fact>
    Public Sub MLDroid_RefreshWritesEachMovie_AndAnImportAppendsItsLine()
        Dim dir As String = Fresh()
        Dim f As mainForm = Library(dir)
        ' The refresh writes one tab-separated line, for the movie only, starting with title,
        ' actor, year and genre and ending in eight True/False columns; the movie has cover art
        ' afterwards.
        MLDroidFileName = dir & "LIST.MLDROID"

        f.mnuMLDroidRefresh.PerformClick()
        Dim lines() As String = File.ReadAllLines(MLDroidFileName)
        Assert.Single(lines)
        Assert.StartsWith("Test Movie" & vbTab & "Ann Actor" & vbTab & "2001" & vbTab & "Drama", lines(0))
        Assert.EndsWith(vbTab & "False" & vbTab & "False" & vbTab & "False" & vbTab & "True" & vbTab & "False" & vbTab & "False" & vbTab & "False" & vbTab & "False", lines(0))
        Assert.NotNull(LVItoIDX(Entry("Test Movie").Tag).apd.Cover)

        ' With MLDroid on, adding a file appends its line to the same file without a refresh.
        MLDroid = True
        AddMovie(Copy("EPISODE10.M4V", dir))
        lines = File.ReadAllLines(MLDroidFileName)
        Assert.Equal(2, lines.Length)
        Assert.StartsWith("Episode 10" & vbTab, lines(1))
    End Sub

    <Fact>
    Public Sub ValidationFile_ListsEntriesMissingFields_AndItsRefreshFindsMovedFiles()
        Dim dir As String = Fresh()
        ' NOTAGS.MP4 lacks most tags, and LOST.MP4 is a second copy of it added under another
        ' name.
        Dim f As mainForm = Imported(dir, "MOVIE.M4V", "NOTAGS.MP4")
        File.Copy(Path.Combine(DataDir, "NOTAGS.MP4"), dir & "LOST.MP4")
        AddMovie(dir & "LOST.MP4")
        Reopen()

        WhenAsked("Create list of files with incomplete information", "Open", dir & "CHECK.LST")
        ' The file has one line per incomplete entry, NOTAGS and LOST here; fields are split by
        ' vertical tabs, and the last one names the missing fields.
        f.mnuCreateValidation.PerformClick()
        Dim lines() As String = File.ReadAllLines(dir & "CHECK.LST")
        Assert.Equal(2, lines.Length)
        Assert.StartsWith(dir & "NOTAGS.MP4" & vbVerticalTab, lines(0))
        Assert.EndsWith(vbVerticalTab & "Date, Rating, Genre, Short Description, Long Description, Cover Art", lines(0))

        Directory.CreateDirectory(dir & "MOVED")
        File.Move(dir & "NOTAGS.MP4", dir & "MOVED/NOTAGS.MP4")
        File.Delete(dir & "LOST.MP4")
        WhenAsked("List of files to refresh", "Open", dir & "CHECK.LST")
        ' The folder answer drops the trailing slash of dir. The refresh finds NOTAGS.MP4 in MOVED
        ' and repoints its entry, and the deleted LOST is the one entry left listed.
        WhenAsked("Browse For Folder", "OK", dir.TrimEnd("/"c))
        f.mnuRefreshValidation.PerformClick()
        Assert.Equal({dir & "LOST"}, Listed())
        Assert.Contains(index.Cast(Of IDXData)(), Function(i) i.apd IsNot Nothing AndAlso i.apd.Filename = dir & "MOVED/NOTAGS.MP4")

        ' A refresh left at its folder dialog runs no further: the next import takes the default flag.
        WhenAsked("List of files to refresh", "Open", dir & "CHECK.LST")
        WhenAsked("Browse For Folder", "Cancel")
        f.mnuRefreshValidation.PerformClick()
        AddMovie(Copy("EPISODE2.M4V", dir))
        Assert.Equal(defaultFlag, LVItoIDX(Entry("Test Show Season 1").Tag).flags)
    End Sub

    <Fact>
    Public Sub ValidateLocations_RepointsMAndLToK_AndReportsAMissingFile()
        Dim dir As String = Fresh()
        Dim f As mainForm = Library(dir)
        File.Delete(dir & "EPISODE9.M4V")
        ' The movie is pointed at an m: path; validation must rewrite it to the K: drive,
        ' upper-cased, and save it.
        LVItoIDX(Entry("Test Movie").Tag).apd.Filename = "m:\Movies\MOVIE.M4V"

        f.mnuValidateLocations.PerformClick()
        Reopen()

        ' Only the deleted EPISODE9 is reported missing, by its file and its entry name.
        Assert.Contains(dir & "EPISODE9.M4V doesn't exist for Test Show Season 1 Episode 9", Status())
        Assert.DoesNotContain("EPISODE2.M4V doesn't exist", Status())
        Assert.Contains("Validation complete", Status())
        Assert.Equal("K:\MOVIES\MOVIE.M4V", LVItoIDX(Entry("Test Movie").Tag).apd.Filename)
    End Sub

End Class
