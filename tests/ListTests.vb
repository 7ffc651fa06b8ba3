''' <summary>
''' Tests of the list view: each builds a library with Library, which resets the shared program
''' state through Fresh and imports one movie and three episodes of one season, then drives the
''' window's private handlers through CallPrivate, much as a key, click or menu would. Results are
''' read back through Entry, Listed and LVItoIDX, and through index for episodes. Globals such as
''' flagKeys, allSeasonEpisodes, stripParens and moviePlayer live outside the window and last from
''' one test to the next, so a test that changes one sets it back before it ends. Dialogs are
''' answered by WhenAsked or WhenShown, which must be armed before the call that opens them, because
''' they poll on a timer while the dialog runs modally.
''' </summary>
Public Class ListTests

    ''' <summary>
    ''' With allEpisodes False the list holds the movie and one season entry. With True the tests
    ''' expect four entries, and one fewer after an episode is deleted.
    ''' </summary>
    Private Function Library(ByVal allEpisodes As Boolean) As mainForm
        Dim dir As String = Fresh()
        allSeasonEpisodes = allEpisodes
        Return Imported(dir, "MOVIE.M4V", "EPISODE2.M4V", "EPISODE9.M4V", "EPISODE10.M4V")
    End Function

    ''' <summary>
    ''' The KeyDown handler is called directly, so it acts on whatever SelectOnly last selected.
    ''' </summary>
    Private Sub Press(ByVal f As mainForm, ByVal k As Keys)
        CallPrivate(f, "lvMovies_KeyDown", f.lvMovies, Key(k))
    End Sub

    <Fact>
    Public Sub FlagKeys_SetOneOfTheFourFlags_AndSpaceClearsThem()
        Dim f As mainForm = Library(False)
        SelectOnly("Test Movie")
        Press(f, Keys.W)
        Assert.Equal(1, CInt(LVItoIDX(Entry("Test Movie").Tag).flags))
        ' S replaces W's flag 1 with 4 rather than adding it, so only one of the four key flags is
        ' held at a time.
        Press(f, Keys.S)
        Assert.Equal(4, CInt(LVItoIDX(Entry("Test Movie").Tag).flags))
        ' Giving flagKeys(4) the code of X makes X set flag 16, which is kept alongside the key
        ' flag: 4 Or 16 = 20.
        flagKeys(4) = AscW("X"c)
        Press(f, Keys.X)
        Assert.Equal(4 Or 16, CInt(LVItoIDX(Entry("Test Movie").Tag).flags))
        ' Space clears the key flag but not the custom one, so 20 becomes 16.
        Press(f, Keys.Space)
        Assert.Equal(16, CInt(LVItoIDX(Entry("Test Movie").Tag).flags))

        ' A flag set on the season reaches each episode, which keeps its own custom flag.
        Dim episodes As List(Of Integer) = GetAllEpisodes(LVItoIDX(Entry("Test Show Season 1").Tag)).Cast(Of Integer)().ToList()
        Dim kids As IDXData = index(episodes(0))
        kids.flags = CByte(kids.flags Or 16)
        ' The altered copy is stored back into index so that the season's handler sees the custom
        ' flag.
        index(episodes(0)) = kids
        SelectOnly("Test Show Season 1")
        Press(f, Keys.W)
        ' Only the first episode had 16 added, so it ends at 1 Or 16 = 17 and the other two at 1.
        Assert.Equal({1 Or 16, 1, 1}, episodes.Select(Function(i) CInt(CType(index(i), IDXData).flags)))
        ' flagKeys is shared state, so X's assignment is undone here, or later tests would see it.
        flagKeys(4) = 0
    End Sub

    <Fact>
    Public Sub CtrlAndAFlagKey_ListsTheEntriesWithThatFlag_AnotherKeyListsAll()
        Dim f As mainForm = Library(True)
        SelectOnly("Test Movie")
        Press(f, Keys.W)

        ' Ctrl with a flag key is handled on KeyUp, not KeyDown.
        CallPrivate(f, "lvMovies_KeyUp", f.lvMovies, Key(Keys.Control Or Keys.W))
        Assert.Equal({"Test Movie"}, Listed())
        ' The test never gives Q a flag, and Ctrl+Q brings back all four entries.
        CallPrivate(f, "lvMovies_KeyUp", f.lvMovies, Key(Keys.Control Or Keys.Q))
        Assert.Equal(4, Listed().Count)
    End Sub

    <Fact>
    Public Sub Delete_OfAnEpisodeLowersItsSeason_OfASeasonTakesItsEpisodes()
        Dim f As mainForm = Library(True)
        SelectOnly("Test Show Season 1 Episode 9")
        Press(f, Keys.Delete)
        Assert.Equal(2, SeasonCount())
        ' Episode 9 is gone, so the season counts 3 − 1 = 2 and the list 4 − 1 = 3.
        Assert.Equal(3, Listed().Count)

        allSeasonEpisodes = False
        ' The list is refilled in the season-only view, so there is a season entry to select.
        FillLV()
        SelectOnly("Test Show Season 1")
        Press(f, Keys.D)
        Assert.Equal({"Test Movie"}, Listed())
        ' An episode imported after its season was deleted makes the season anew.
        AddMovie(Copy("EPISODE2.M4V", DBPath))
        Assert.Equal({"Test Movie", "Test Show Season 1"}, Listed())
        Assert.Equal(1, SeasonCount())
        Reopen()
        Assert.Equal({"Test Movie", "Test Show Season 1"}, Listed().OrderBy(Function(s) s))
        ' Three records are not free after the reopen (the movie, the remade season and its one
        ' episode), so the records of the deleted season and its episodes are not counted.
        Assert.Equal(3, index.Cast(Of IDXData)().Count(Function(i) i.status <> IDXStatus.free))
    End Sub

    <Fact>
    Public Sub HideArchived_LeavesOutTheEntriesWithTheFourthCustomFlag_ShowArchivedListsThemAgain()
        Dim f As mainForm = Library(False)
        Dim movie As IDXData = LVItoIDX(Entry("Test Movie").Tag)
        movie.flags = 128
        ' The changed value is written back at the index slot that its idxSub names.
        index(movie.idxSub) = movie

        f.mnuHideArchived.PerformClick()
        Assert.DoesNotContain("Test Movie", Listed())
        ' The menu's text flips to offer the opposite action.
        Assert.Equal("Show Archived!", f.mnuHideArchived.Text)
        f.mnuHideArchived.PerformClick()
        Assert.Equal({"Test Movie", "Test Show Season 1"}, Listed())
    End Sub

    <Fact>
    Public Sub RunUnattended_TurnsTheQuestionsOffAndOn()
        Dim f As mainForm = MainWindow()
        ' Fresh leaves unattended True, so the first click turns it off.
        Fresh()
        f.mnuRunUnattended.PerformClick()
        Assert.False(unattended)
        f.mnuRunUnattended.PerformClick()
        Assert.True(unattended)
        Assert.Equal("Run Attended", f.mnuRunUnattended.Text)

        ' Archive leaves the program unattended, and the menu says so.
        f.mnuRunUnattended.PerformClick()
        ' Archive runs against a new, empty database, and its folder question is cancelled;
        ' unattended was False before the click.
        NewDatabase(DBPath & "ARCHIVE.MXA")
        WhenAsked("Browse For Folder", "Cancel")
        f.mnuArchive.PerformClick()
        Assert.True(unattended)
        Assert.Equal("Run Attended", f.mnuRunUnattended.Text)
    End Sub

    <Fact>
    Public Sub DoubleClick_HandsTheFileToTheMoviePlayer()
        Dim f As mainForm = Library(False)
        Dim player As String = DBPath & "PLAY.SH"
        ' The script writes its first argument to PLAYED, so the test can see which path the
        ' program passed.
        File.WriteAllText(player, "#!/bin/sh" & vbLf & "echo ""$1"" > " & DBPath & "PLAYED" & vbLf)
        Diagnostics.Process.Start("chmod", "+x " & player).WaitForExit()
        Try
            SelectOnly("Test Movie")
            ' With no player set, as a new profile reads it, nothing is played.
            moviePlayer = ""
            ' This first double-click, with no player set, must not create PLAYED, or the check
            ' below would read the wrong run.
            CallPrivate(f, "lvMovies_Doubleclick", f.lvMovies, EventArgs.Empty)
            moviePlayer = player
            CallPrivate(f, "lvMovies_Doubleclick", f.lvMovies, EventArgs.Empty)
            Dim waited As Integer = 0
            ' The player runs as its own process, so the test polls for up to 100 × 50 ms = 5 s.
            While Not File.Exists(DBPath & "PLAYED") AndAlso waited < 100
                Threading.Thread.Sleep(50)
                waited += 1
            End While
            ' A short pause lets the script finish writing before the file is read.
            Threading.Thread.Sleep(100)
            Assert.Equal(DBPath & "MOVIE.M4V", File.ReadAllText(DBPath & "PLAYED").Trim())
        Finally
            ' moviePlayer is shared state and is cleared even when an assertion fails.
            moviePlayer = Nothing
        End Try
    End Sub

    <Fact>
    Public Sub Refresh_RereadsTheTags_FromFileTakesTheChosenFile_AndTheFilenameBoxSavesAnEdit()
        Dim f As mainForm = Library(False)
        Dim dir As String = DBPath
        SelectOnly("Test Movie")
        ' apd is changed in place through the entry, so Refresh is what has to restore the genre.
        LVItoIDX(Entry("Test Movie").Tag).apd.Genre = "Changed"
        CallPrivate(f, "cmnuRefresh_Click", f, EventArgs.Empty)
        Assert.Equal("Drama", LVItoIDX(Entry("Test Movie").Tag).apd.Genre)
        File.Move(dir & "MOVIE.M4V", dir & "AWAY.M4V")
        CallPrivate(f, "cmnuRefresh_Click", f, EventArgs.Empty)
        ' With the file moved away, Refresh reports the failure and keeps the values it already
        ' had.
        Assert.Contains("could not be opened", Status())
        Assert.Equal("Drama", LVItoIDX(Entry("Test Movie").Tag).apd.Genre)
        File.Move(dir & "AWAY.M4V", dir & "MOVIE.M4V")

        File.Copy(dir & "MOVIE.M4V", dir & "OTHER.M4V")
        ' The answer is armed before the handler opens the modal Open Movie File dialog.
        WhenAsked("Open Movie File", "Open", dir & "OTHER.M4V")
        CallPrivate(f, "cmnuRefreshFile_Click", f, EventArgs.Empty)
        Assert.Equal(dir & "OTHER.M4V", LVItoIDX(Entry("Test Movie").Tag).apd.Filename)
        ' A file that is no movie leaves the entry as it was.
        WhenAsked("Open Movie File", "Open", Copy("NOTMOVIE.MP4", dir))
        CallPrivate(f, "cmnuRefreshFile_Click", f, EventArgs.Empty)
        Assert.Equal(dir & "OTHER.M4V", LVItoIDX(Entry("Test Movie").Tag).apd.Filename)

        ' Only the edit in the filename box is made here; the reopen shows that it reached the
        ' saved record.
        f.tbFilename.Text = dir & "RENAMED.M4V"
        Reopen()
        Assert.Equal(dir & "RENAMED.M4V", LVItoIDX(Entry("Test Movie").Tag).apd.Filename)

        ' A season keeps its title and episode count, though its record is a clone of an episode's.
        SelectOnly("Test Show Season 1")
        CallPrivate(f, "cmnuRefresh_Click", f, EventArgs.Empty)
        Assert.Equal("Test Show", LVItoIDX(Entry("Test Show Season 1").Tag).apd.Title)
        Assert.Equal(3, SeasonCount())

        ' Save refuses an entry whose title Strip Parens leaves empty on Refresh, and leaves its
        ' record, and the one after it, as they were.
        AddMovie(Copy("REC.M4V", dir))
        AddMovie(Copy("NOTAGS.MP4", dir))
        ' Saving first puts both new records on disk before the refused save.
        SaveDatabase()
        stripParens = True
        SelectOnly("[REC]")
        CallPrivate(f, "cmnuRefresh_Click", f, EventArgs.Empty)
        Reopen()
        ' The titles are read from the records on disk at each entry's apdOffset, not from memory,
        ' so this shows both records were left as written.
        Assert.Equal({"[REC]", dir & "NOTAGS"}, Listed().Where(Function(t) Not t.StartsWith("Test")).Select(Function(t)
            Dim record As New APData
            record.ReadAt(brDB, LVItoIDX(Entry(t).Tag).apdOffset)
            Return record.Title
        End Function))
    End Sub

    <Fact>
    Public Sub Selecting_FillsTheThreeTabs_AndEnlargeShowsTheCoverInItsOwnWindow()
        Dim f As mainForm = Library(False)
        LVItoIDX(Entry("Test Movie").Tag).apd.Title = "Test Movieâ€™"
        SelectOnly("Test Movie")
        ' The selection handler is called directly to fill the tabs from the selected entry.
        f.lvMovies_SelectedIndexChanged(Nothing, Nothing)
        Assert.Equal("Test Movie'", f.tbTitle.Text)
        Assert.Equal("Drama", f.tbGenre.Text)
        Assert.Equal("Dee Rector", f.tbDirector.Text)
        ' The grid's new-row placeholder is left out; only the three chapter titles are compared.
        Assert.Equal({"Opening", "Middle", "Ending"}, f.dgvChapters.Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).Select(Function(r) CStr(r.Cells(1).Value)))
        Assert.Equal("40 x 60", f.lblCoverDimensions.Text)

        CallPrivate(f, "btnEnlarge_Click", f, EventArgs.Empty)
        ' Single fails if a CoverArt window from earlier were still open, which is why this one is
        ' closed.
        Dim window As CoverArt = Application.OpenForms.OfType(Of CoverArt)().Single()
        ' The enlarged window shows the same Image object as the cover box, not a copy.
        Assert.Same(f.pbCover.Image, window.pbCover.Image)
        window.Close()

        SelectOnly("Test Show Season 1")
        f.lvMovies_SelectedIndexChanged(Nothing, Nothing)
        ' For a season the episode box is relabelled and holds the count of its episodes.
        Assert.Equal("# of Episodes", f.lblEpisodes.Text)
        Assert.Equal("3", f.tbEpisode.Text)
    End Sub

End Class
