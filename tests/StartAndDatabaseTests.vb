Imports System.Threading

''' <summary>
''' Tests of start-up, of opening, saving, rebuilding and compacting the database with its .idx
''' index, and of the command line; they share the program's globals and its settings section, which
''' each test sets before use.
''' </summary>
Public Class StartAndDatabaseTests

    <Fact>
    Public Sub Start_ListsTheLastDatabaseAndCarriesOnPastTheShares()
        Dim dir As String = Fresh()
        NewDatabase(dir & "START.MXA")
        AddMovie(Copy("MOVIE.M4V", dir))
        SaveDatabase()
        CloseDatabase()
        ' These settings make start-up open this database, and CheckForUpdates is turned off.
        SaveSetting(sectionName, "DBName", dir & "START.MXA")
        SaveSetting(sectionName, "DBPath", dir)
        SaveSetting(sectionName, "CheckForUpdates", "False")
        DBName = ""
        ' Both are cleared, so the assertions can only pass if start-up itself opened and loaded
        ' the database.
        DBLoadComplete = False
        ' Clearing the default instance makes MainWindow create a new window, so its Load runs
        ' again.
        MovieLibrary.My.MyProject.Forms.mainForm = Nothing

        Dim f As mainForm = MainWindow()
        f.Show()
        Dim waited As Integer = 0
        ' The load thread ends before the test does, so it never reaches the next test's window.
        While tFill.IsAlive AndAlso waited < 1000
            Application.DoEvents()
            Thread.Sleep(10)
            waited += 1
        End While

        Assert.True(DBLoadComplete)
        Assert.Equal({"Test Movie"}, Listed())
        ' Failing to read the shares is reported, but the load still completes.
        Assert.Contains("Could not read the shares", Status())
        Assert.True(File.Exists(dir & "MovieLibrary.log"))
    End Sub

    <Fact>
    Public Sub Exit_WhileTheListIsFilling_StopsTheLoadFirst_AndSavesTheWholeIndex()
        Dim dir As String = Fresh()
        Dim f As mainForm = Imported(dir, "MOVIE.M4V")
        SaveDatabase()
        CloseDatabase()
        Dim movie As String = File.ReadAllLines(IDXName)(0)
        File.WriteAllLines(IDXName, Enumerable.Range(0, 20000).Select(Function(i) movie.Replace("Test Movie", "Film " & i)))
        ' Exit saves only while dontSave is False.
        dontSave = False
        f.lvMovies.Items.Clear()
        tFill = New Thread(AddressOf ReadDatabase)
        tFill.Start()
        ' Wait until the load thread has listed its first entry, so the exit below lands mid-load.
        While f.lvMovies.Items.Count = 0
            Application.DoEvents()
        End While
        ' The load now waits on this thread to list its next entry, while it holds the index.
        Dim stuck As Boolean
        ' If the exit deadlocks with the load, the watchdog marks the test stuck after 10 s and
        ' aborts the load thread, so the test fails instead of hanging.
        Using watchdog As New Timer(Sub()
                                        stuck = True
                                        tFill.Abort()
                                    End Sub, Nothing, 10000, Timeout.Infinite)
            CallPrivate(f, "mainForm_FormClosed", f, New FormClosedEventArgs(CloseReason.UserClosing))
        End Using
        Application.DoEvents()

        Assert.False(stuck)
        ' Every one of the 20000 lines is saved, so exit did not write an index cut short by the
        ' stopped load.
        Assert.Equal(20000, File.ReadAllLines(IDXName).Length)
    End Sub

    <Fact>
    Public Sub NewDatabase_AfterAnother_HoldsOnlyItsOwnEntries_AndExitSavesIt()
        Dim dir As String = Fresh()
        Dim f As mainForm = MainWindow()
        NewDatabase(dir & "FIRST.MXA")
        AddMovie(Copy("MOVIE.M4V", dir))
        SaveDatabase()
        ' dontSave is set here, so the SECOND.idx read at the end shows that exit still saved the
        ' new database.
        dontSave = True
        loadComplete = True

        ' Keeping an existing file leaves the open database in use.
        File.WriteAllText(dir & "TAKEN.MXA", "taken")
        WhenAsked("Create Movie Database", "Open", dir & "TAKEN.MXA")
        ' Answering No to the question about the existing file keeps FIRST.MXA open, so the
        ' episode below joins the movie there.
        WhenAsked("MovieLibrary", "No")
        f.mnuNew.PerformClick()
        AddMovie(Copy("EPISODE2.M4V", dir))
        Assert.Equal({"Test Movie", "Test Show Season 1"}, Listed())

        WhenAsked("Create Movie Database", "Open", dir & "SECOND.MXA")
        f.mnuNew.PerformClick()
        AddMovie(Copy("MOVIE.M4V", dir))
        CallPrivate(f, "mainForm_FormClosed", f, New FormClosedEventArgs(CloseReason.UserClosing))

        Assert.Equal(dir & "SECOND.MXA", DBName)
        ' The new database starts empty, so only the movie added after New is listed.
        Assert.Equal({"Test Movie"}, Listed())
        Assert.Single(File.ReadAllLines(dir & "SECOND.idx"))
    End Sub

    <Fact>
    Public Sub Record_IsReadBackAsWritten_FullAndPartial()
        Dim apd As New APData With {.Title = "T", .Kind = "TV Show", .Director = "D", .Producer = "P", .Screenwriter = "S",
            .Actors = "A", .Cast = "C", .MovieDate = "2001", .Rating = "R", .Genre = "G", .TVShow = "Sh", .TVSeason = 3,
            .TVEpisodeID = "E3", .TVEpisode = 7, .TVNetwork = "N", .ShortDescription = "SD", .LongDescription = "LD",
            .HD = True, .CNID = 42, .flags = 5, .Filename = "F.M4V", .duration = TimeSpan.FromSeconds(90),
            .Cover = New Bitmap(8, 6)}
        apd.Chapters = {New chapterData With {.number = 1, .title = "One", .duration = New TimeSpan(0, 1, 30)}}
        Dim ms As New MemoryStream
        ' The same bytes are read back twice: once in full and once without the cover.
        apd.Write(New BinaryWriter(ms))

        For Each full As Boolean In {True, False}
            ' Each pass rewinds to the start of the one written record.
            ms.Position = 0
            Dim back As New APData
            Assert.True(back.Read(New BinaryReader(ms), full))
            Assert.Equal({"T", "TV Show", "D", "P", "S", "A", "C", "2001", "R", "G", "Sh", "E3", "N", "SD", "LD", "F.M4V"},
                         {back.Title, back.Kind, back.Director, back.Producer, back.Screenwriter, back.Actors, back.Cast,
                          back.MovieDate, back.Rating, back.Genre, back.TVShow, back.TVEpisodeID, back.TVNetwork,
                          back.ShortDescription, back.LongDescription, back.Filename})
            Assert.Equal({3, 7, 42, 5}, {back.TVSeason, back.TVEpisode, back.CNID, CInt(back.flags)})
            Assert.True(back.HD)
            Assert.Equal(90.0, back.duration.TotalSeconds)
            Assert.Equal("One", back.Chapters(0).title)
            Assert.Equal(New TimeSpan(0, 1, 30), back.Chapters(0).duration)
            ' A partial read returns every other field but leaves Cover as Nothing.
            If full Then Assert.Equal(New Size(8, 6), back.Cover.Size) Else Assert.Null(back.Cover)
        Next
    End Sub

    <Fact>
    Public Sub NewDatabase_SavedAndOpenedAgain_ListsTheSameEntries()
        Dim dir As String = Fresh()
        NewDatabase(dir & "NEW.MXA")
        AddMovie(Copy("MOVIE.M4V", dir))
        AddMovie(Copy("EPISODE2.M4V", dir))
        AddMovie(Copy("EPISODE9.M4V", dir))
        Dim before As List(Of String) = Listed()

        Reopen()

        Assert.Equal(before.OrderBy(Function(s) s), Listed().OrderBy(Function(s) s))
        ' Two entries are listed: the movie and one season holding both episodes.
        Assert.Equal(2, Listed().Count)
        CheckAPD(Entry("Test Show Season 1").Tag, True)
        Assert.Equal(2, SeasonCount())

        ' A key found twice in the index keeps the later line's entry.
        CloseDatabase()
        ' The first line beginning with "0" is appended again, so its key appears twice in the
        ' index.
        File.AppendAllLines(dir & "NEW.idx", {File.ReadAllLines(dir & "NEW.idx").First(Function(l) l.StartsWith("0"))})
        MainWindow().lvMovies.Items.Clear()
        ReadDatabase()
        Assert.Contains("Test Movie", Listed())
    End Sub

    <Fact>
    Public Sub DatabaseWithoutIndex_IsRebuilt_AskingForAMissingEpisodeNumber()
        Dim dir As String = Fresh()
        NewDatabase(dir & "REBUILD.MXA")
        AddMovie(Copy("MOVIE.M4V", dir))
        AddMovie(Copy("EPISODE2.M4V", dir))
        AddMovie(Copy("EPISODE9.M4V", dir))
        ' The episode's record is written straight to the end of the data file, bypassing the
        ' index, so only a rebuild will find it.
        Dim zero As APData = ReadAP(Copy("EPISODE10.M4V", dir))
        zero.TVEpisode = 0
        zero.Title = "Episode 0"
        zero.Cover = New Bitmap(8, 6)
        zero.WriteAtEnd(bwDB)
        SaveDatabase()
        CloseDatabase()
        ' Without the index, ReadDatabase has to rebuild from the records themselves.
        File.Delete(dir & "REBUILD.idx")
        index = New ArrayList
        Dim asked As String = Nothing
        Dim answer As Action(Of ZeroEpisode) = Sub(z)
                                                   asked = z.tbTitle.Text
                                                   z.tbEpisode.Text = "10"
                                                   z.btnOK.PerformClick()
                                               End Sub
        ' The answer is armed before ReadDatabase, since the rebuild asks for the episode number
        ' in a modal ZeroEpisode dialog.
        WhenShown(answer)

        ReadDatabase()

        Assert.Equal("Episode 0", asked)
        Assert.True(File.Exists(dir & "REBUILD.idx"))
        Assert.Equal({"Test Movie", "Test Show Season 1"}, Listed().OrderBy(Function(s) s))
        ' With the typed number 10, the season counts episodes 2, 9 and 10.
        Assert.Equal(3, SeasonCount())

        ' Exit keeps the typed number in the record, so the next rebuild does not ask again.
        SaveDatabase()
        Dim typed As IDXData = index.Cast(Of IDXData)().First(Function(i) i.apd IsNot Nothing AndAlso i.apd.Title = "Episode 0")
        Dim record As New APData
        Assert.True(record.ReadAt(brDB, typed.apdOffset))
        Assert.Equal(10, record.TVEpisode)
        Assert.Equal(10.0, record.duration.TotalSeconds)

        ' A second rebuild reads every record written after the first, the typed number included,
        ' and those after a record that was rewritten shorter in place.
        Reopen()
        AddMovie(Copy("NOTAGS.MP4", dir))
        SelectOnly("Test Movie")
        ' The path ending in M.M4V is four characters shorter than the one ending in MOVIE.M4V, so
        ' the movie's record is rewritten shorter in place.
        MainWindow().tbFilename.Text = dir & "M.M4V"
        Dim rebuild As Action = Sub()
                                    SaveDatabase()
                                    CloseDatabase()
                                    File.Delete(dir & "REBUILD.idx")
                                    index = New ArrayList
                                    ReadDatabase()
                                End Sub
        asked = Nothing
        WhenShown(answer)
        rebuild()
        ' No dialog was shown, because the saved record already holds episode 10.
        Assert.Null(asked)
        ' Three entries: the movie, the season and the file without tags.
        Assert.Equal(3, Listed().Count)

        ' A third rebuild meets a third copy of a moved record and still lists it once, and an
        ' episode with a cover, moved by each Save after a rebuild, counts once in its season.
        rebuild()
        Assert.Equal(3, Listed().Count)
        Assert.Equal(3, Listed().Distinct().Count())
        Assert.Equal(3, SeasonCount())
    End Sub

    <Fact>
    Public Sub DatabaseCutShort_IsReported_AndExitLeavesIt()
        Dim dir As String = Fresh()
        ' NewDatabase writes an Int32 9, an Int32 0 and a byte; this file has the leading Int32 9
        ' but only one byte of the next, so reading stops short.
        File.WriteAllBytes(dir & "CUT.MXA", {9, 0, 0, 0, 1})
        DBName = dir & "CUT.MXA"
        IDXName = dir & "CUT.idx"
        dontSave = False

        ReadDatabase()

        Assert.Contains("Error reading database", Status())
        ' After the failed read, dontSave is set, so exit will not overwrite the damaged file.
        Assert.True(dontSave)
    End Sub

    <Fact>
    Public Sub Compact_DropsDeletedEntries_AndKeepsTheRestReadable()
        Dim dir As String = Fresh()
        Dim f As mainForm = MainWindow()
        NewDatabase(dir & "COMPACT.MXA")
        AddMovie(Copy("MOVIE.M4V", dir))
        AddMovie(Copy("EPISODE2.M4V", dir))
        SaveDatabase()
        SelectOnly("Test Movie")
        ' The movie is deleted and saved, so Compact has a record to drop.
        CallPrivate(f, "lvMovies_KeyDown", f.lvMovies, Key(Keys.Delete))
        SaveDatabase()
        Dim sizeBefore As Long = fsDB.Length

        f.mnuCompact.PerformClick()

        Assert.True(fsDB.Length < sizeBefore)
        brDB.BaseStream.Seek(4, SeekOrigin.Begin)
        ' The Int32 at offset 4, which NewDatabase wrote as 0, reads 2 after Compact.
        Assert.Equal(2, brDB.ReadInt32())
        Assert.Equal({"Test Show Season 1"}, Listed())
        Assert.DoesNotContain(File.ReadAllLines(IDXName), Function(l) l.Split(ff)(4) = "1")
        SelectOnly("Test Show Season 1")
        f.lvMovies_SelectedIndexChanged(Nothing, Nothing)
        Assert.Equal("Test Show", f.tbShow.Text)

        ' A rebuild passes over the season's own record, which Compact wrote before its only episode.
        Dim rebuilding As Boolean = True
        ' The match only holds while rebuilding is True, so this answer closes a ZeroEpisode
        ' dialog from the rebuild below and never one from a later test.
        WhenShown(Of ZeroEpisode)(Sub(z) z.Close(), Function(z) rebuilding)
        CloseDatabase()
        File.Delete(IDXName)
        index = New ArrayList
        ReadDatabase()
        rebuilding = False
        Assert.Equal(1, SeasonCount())

        ' When the database cannot be renamed, its index is left as it was.
        File.Delete(dir & "COMPACT.MXA.old")
        ' Any .old file the first Compact left is removed, and a folder of that name makes the
        ' rename fail.
        Directory.CreateDirectory(dir & "COMPACT.MXA.old")
        Dim indexBefore As String = File.ReadAllText(IDXName)
        f.mnuCompact.PerformClick()
        Assert.Contains("Failed renaming", Status())
        Assert.Equal(indexBefore, File.ReadAllText(IDXName))
    End Sub

    <Fact>
    Public Sub CommandLine_DOpensThatDatabase_KListsOneKind_AndABadArgumentIsReported()
        Dim dir As String = Fresh()
        Dim f As mainForm = Imported(dir, "MOVIE.M4V", "EPISODE2.M4V")
        SaveDatabase()
        CloseDatabase()
        SaveSetting(sectionName, "DBName", dir & "OTHER.MXA")
        SaveSetting(sectionName, "DBPath", dir)
        SaveSetting(sectionName, "CheckForUpdates", "False")
        ' Flushing puts the settings on disk so the separate process can read them.
        CheckRegRoot(sectionName).Flush()
        ' The settings name OTHER.MXA, so a log line saying the load completed shows that /D
        ' opened LIST.MXA instead.
        Dim start As New Diagnostics.ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MovieLibrary.exe") & """ /D " & dir & "LIST.MXA /K Movie")
        start.UseShellExecute = False
        ' MONO_IOMAP=all lets Mono match file paths without regard to case in the child process.
        start.EnvironmentVariables("MONO_IOMAP") = "all"
        Dim log As String = ""
        Using program As Diagnostics.Process = Diagnostics.Process.Start(start)
            ' The log is polled for up to 301 × 100 ms, about 30 s, before the program is killed.
            For waited As Integer = 0 To 300
                If File.Exists(dir & "MovieLibrary.log") Then
                    ' The log is opened with FileShare.ReadWrite because the running program still
                    ' holds it open for writing.
                    Using reader As New StreamReader(New FileStream(dir & "MovieLibrary.log", FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                        log = reader.ReadToEnd()
                    End Using
                End If
                If log.Contains("Load complete") Then Exit For
                Thread.Sleep(100)
            Next
            program.Kill()
        End Using
        Assert.Contains("Load complete", log)

        parmFilterKind = "Movie"
        ' parmFilterKind is what /K sets; here it is set directly and the list is checked in this
        ' process.
        ReadDatabase()
        parmFilterKind = ""
        Assert.Equal({"Test Movie"}, Listed())

        Dim argument As String = Environment.GetCommandLineArgs()(1)
        ' ProcessArgs sees this test process's own arguments; the first one is not a valid
        ' parameter, so it returns False and reports it by name.
        Assert.False(CBool(CallPrivate(f, "ProcessArgs")))
        Assert.Contains("Parameter " & argument & " not valid", Status())
    End Sub

End Class
