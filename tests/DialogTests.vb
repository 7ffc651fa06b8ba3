''' <summary>
''' Drives the program's dialogs and main-window handlers and checks what lands in the listing, the
''' global settings and the status log. Tests that need entries import a few test media files first.
''' Before the menu click or private handler call that opens a dialog, they register a callback that
''' fills that dialog and closes it. They then read the results once the call returns. Settings
''' tests set the globals to other values before ReadPreferences, so an assert passes only on a
''' value read back from storage, and the two Preferences tests that write flags remove the settings
''' key in Finally. Private handlers and fields are reached through CallPrivate and reflection.
''' </summary>
Public Class DialogTests

    ''' <summary>
    ''' Imports four files with allSeasonEpisodes on, so each episode gets its own entry: the movie
    ''' and three episodes are the four entries an unfiltered search returns.
    ''' </summary>
    Private Function Library() As mainForm
        Dim dir As String = Fresh()
        allSeasonEpisodes = True
        Return Imported(dir, "MOVIE.M4V", "EPISODE10.M4V", "EPISODE2.M4V", "EPISODE9.M4V")
    End Function

    ''' <summary>
    ''' Registers a callback that fills the Search dialog and presses OK, then opens the dialog
    ''' through the menu; the result is the listing the search leaves once the click returns.
    ''' </summary>
    Private Function SearchFor(ByVal fill As Action(Of Search)) As List(Of String)
        Dim f As mainForm = MainWindow()
        WhenShown(Of Search)(Sub(s)
                                 fill(s)
                                 s.btnOK.PerformClick()
                             End Sub)
        f.mnuSearch.PerformClick()
        Return Listed()
    End Function

    <Fact>
    Public Sub Search_JoinsItsFilters()
        Library()
        ' Only these two genres are offered, so Comedy can be picked by item in the genre list
        ' below.
        userGenres.Clear()
        userGenres.Add("Comedy", "Comedy")
        userGenres.Add("Drama", "Drama")

        ' Filters given together must all hold: a title match on "episode" keeps the three
        ' episodes with flag entry 6 selected, and none with entry 3.
        Assert.Equal(3, SearchFor(Sub(s)
                                      s.tbTitle.Text = "episode"
                                      s.lbFlags.SelectedIndex = 6
                                  End Sub).Count)
        Assert.Empty(SearchFor(Sub(s)
                                   s.tbTitle.Text = "episode"
                                   s.lbFlags.SelectedIndex = 3
                               End Sub))
        ' Years 2000 to 2002 hold only the movie, dated 2001; the show is from 2005.
        Assert.Equal({"Test Movie"}, SearchFor(Sub(s)
                                                   s.tbStartYear.Text = "2000"
                                                   s.tbEndYear.Text = "2002"
                                               End Sub))
        Assert.Equal(3, SearchFor(Sub(s)
                                      ' Clearing first leaves Comedy as the only genre in the
                                      ' filter, and three entries match it.
                                      s.lbGenre.ClearSelected()
                                      s.lbGenre.SelectedItem = "Comedy"
                                  End Sub).Count)
        Assert.Equal({"Test Movie"}, SearchFor(Sub(s) s.cmbKind.SelectedItem = "Movie"))
        ' Index -1 leaves the kind unset, and with no other filter all four entries come back.
        Assert.Equal(4, SearchFor(Sub(s) s.cmbKind.SelectedIndex = -1).Count)
    End Sub

    <Fact>
    Public Sub PageSetup_SavesWhatReadPreferencesReadsBack()
        Fresh()
        WhenShown(Of PageSetup)(Sub(p)
                                    p.cmbListingType.SelectedIndex = 2
                                    p.tbHeaderText.Text = "My Movies"
                                    p.tbFontSize.Text = "9"
                                    p.cbUseLongDesc.Checked = True
                                    p.tbMaxDescLines.Text = "4"
                                    p.btnOK.PerformClick()
                                End Sub)
        ' The click saves the dialog's values; the lines after it set each global to something
        ' else, so the asserts pass only on what ReadPreferences reads back.
        MainWindow().mnuPageSetup.PerformClick()
        printListingType = listingType.singleLine
        headerText = ""
        useLongDescription = False
        maxDescLines = 0
        printFont = New Font("Arial", 20)

        ReadPreferences()

        ' Listing type entry 2 reads back as listingType.detailed, and the size typed as the text
        ' "9" reads back as a 9-point font.
        Assert.Equal(listingType.detailed, printListingType)
        Assert.Equal("My Movies", headerText)
        Assert.True(useLongDescription)
        Assert.Equal(4, maxDescLines)
        Assert.Equal(9, CInt(printFont.Size))
    End Sub

    <Fact>
    Public Sub ColumnClick_SortsDownThenUp()
        Dim f As mainForm = Library()
        ' The handler is called directly with column 0: the first call must order the list
        ' descending and the second ascending, compared case-insensitively in the current culture.
        CallPrivate(f, "lvMovies_ColumnClick", f.lvMovies, New ColumnClickEventArgs(0))
        Dim down As List(Of String) = Listed()
        CallPrivate(f, "lvMovies_ColumnClick", f.lvMovies, New ColumnClickEventArgs(0))

        Assert.Equal(down.OrderByDescending(Function(s) s, StringComparer.CurrentCultureIgnoreCase), down)
        Assert.Equal(down.OrderBy(Function(s) s, StringComparer.CurrentCultureIgnoreCase), Listed())
    End Sub

    <Fact>
    Public Sub TVSeriesWindow_ListsEpisodesInOrder_AndHandsTheirFlagsBack()
        Dim f As mainForm = Library()
        ' With allSeasonEpisodes off, a refill groups the three episodes under one season entry,
        ' which the double-click on the main list opens.
        allSeasonEpisodes = False
        FillLV()
        ' The season opens with no player set, and a double-click on an episode then plays nothing.
        moviePlayer = Nothing
        SelectOnly("Test Show Season 1")
        Dim episodes As List(Of String) = Nothing
        Dim played As Exception = Nothing
        WhenShown(Of TVSeries)(Sub(t)
                                   ' The names are captured while the window is open and must come
                                   ' in episode-number order 2, 9, 10; ordered as text, 10 would
                                   ' come first.
                                   episodes = t.lvEpisodes.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text.Trim()).ToList()
                                   t.lvEpisodes.Items(0).Selected = True
                                   moviePlayer = ""
                                   ' Record.Exception keeps whatever the double-click throws with
                                   ' an empty player, for the Null assert below.
                                   played = Record.Exception(Sub() t.lvEpisodes_Doubleclick(t.lvEpisodes, EventArgs.Empty))
                                   For Each i As ListViewItem In t.lvEpisodes.Items
                                       i.Selected = True
                                   Next
                                   ' Every episode is selected before cmnuWatched, so the mark
                                   ' covers all three and the season entry's flags read 1 after
                                   ' the window closes.
                                   t.cmnuWatched.PerformClick()
                                   t.Close()
                               End Sub)

        ' The TVSeries callback runs inside this call, so the captured values are set once it
        ' returns.
        CallPrivate(f, "lvMovies_Doubleclick", f.lvMovies, EventArgs.Empty)

        Assert.Equal({"Test Show Season 1 Episode 2", "Test Show Season 1 Episode 9", "Test Show Season 1 Episode 10"}, episodes)
        Assert.Null(played)
        Assert.Equal(1, CInt(CType(Entry("Test Show Season 1").Tag, IDXData).flags))
    End Sub

    <Fact>
    Public Sub TVSeriesWindow_DeletesRenamesAndRefreshesItsEpisodes()
        Dim f As mainForm = Library()
        Dim dir As String = DBPath
        allSeasonEpisodes = False
        FillLV()
        ' A non-empty player for this test; the copies under new names give the refresh steps real
        ' files to point at.
        moviePlayer = "true"
        File.Copy(dir & "EPISODE2.M4V", dir & "RENAMED.M4V")
        File.Copy(dir & "EPISODE9.M4V", dir & "TEN.M4V")
        SelectOnly("Test Show Season 1")
        WhenShown(Of TVSeries)(Sub(t)
                                   Dim pick As Action(Of String) = Sub(episode)
                                                                       For Each i As ListViewItem In t.lvEpisodes.Items
                                                                           i.Selected = i.Text.Trim().EndsWith(episode)
                                                                       Next
                                                                   End Sub
                                   ' Each step selects exactly one episode by the end of its name:
                                   ' Episode 9 gets the D key, Episode 2 a new file name and
                                   ' cmnuRefresh, Episode 10 a refresh from TEN.M4V through the
                                   ' open-file dialog.
                                   pick("Episode 9")
                                   CallPrivate(t, "lvEpisodes_KeyUp", t.lvEpisodes, Key(Keys.D))
                                   pick("Episode 2")
                                   t.tbFilename.Text = dir & "RENAMED.M4V"
                                   CallPrivate(t, "cmnuRefresh_Click", t, EventArgs.Empty)
                                   pick("Episode 10")
                                   WhenAsked("Open Movie File", "Open", dir & "TEN.M4V")
                                   CallPrivate(t, "cmnuRefreshFile_Click", t, EventArgs.Empty)
                                   t.Close()
                               End Sub)
        CallPrivate(f, "lvMovies_Doubleclick", f.lvMovies, EventArgs.Empty)
        Reopen()

        Assert.Equal(2, SeasonCount())
        Dim files As New List(Of String)
        ' Used entries whose key starts with 1 are paired as file name and title after CheckAPD:
        ' Episode 2 now sits on RENAMED.M4V, the entry refreshed from TEN.M4V, a copy of EPISODE9,
        ' is titled Episode 9, and no entry points at EPISODE9.M4V.
        For i As Integer = 0 To index.Count - 1
            Dim episode As IDXData = index(i)
            If episode.status <> IDXStatus.free AndAlso episode.key.StartsWith("1") Then
                CheckAPD(episode)
                files.Add(episode.apd.Filename & " " & episode.apd.Title)
            End If
        Next
        Assert.Equal({dir & "RENAMED.M4V Episode 2", dir & "TEN.M4V Episode 9"}, files.OrderBy(Function(n) n))
        Assert.DoesNotContain("could not be opened", Status())
    End Sub

    <Fact>
    Public Sub Preferences_SavesEachOption_AndTheNextStartReadsItBack()
        Dim f As mainForm = Library()
        ' The Finally block deletes the settings key and restores the globals and menu item this
        ' test changed, so later tests start without them.
        Try
            WhenShown(Of Preferences)(Sub(p)
                                          p.cbAllEpisodes.Checked = False
                                          p.cbDisplayYear.Checked = True
                                          p.cbStripParens.Checked = True
                                          p.cbSort.Checked = True
                                          p.tbFlag1.Text = "Kids"
                                          p.tbKey1.Text = "k"
                                          p.lbFlags.ClearSelected()
                                          ' Only list entry 2 is selected, which must come back as
                                          ' defaultFlag 4, that is 2 to the power 2.
                                          p.lbFlags.SetSelected(2, True)
                                          p.tbMoviePlayer.Text = "/usr/bin/player"
                                          p.tbDirRedirectFrom.Text = "m:\movies"
                                          p.cbOverwrite.SelectedIndex = 2
                                          ' Export fields 2 and 8 go into the dialog's own
                                          ' collection and must read back in that order.
                                          p.seExportFields = New Collection
                                          p.seExportFields.Add(2, "2")
                                          p.seExportFields.Add(8, "8")
                                          p.seExportEpisodes = True
                                          p.OK_Button.PerformClick()
                                      End Sub)
            f.mnuPreferences.PerformClick()
            ' Already before any read-back, displayYear adds the year and allSeasonEpisodes off
            ' leaves one season entry; the labelled custom flag makes cmnuOpt1 available.
            Assert.Equal({"Test Movie (2001)", "Test Show (2005)  Season 1"}, Listed())
            Assert.True(f.cmnuOpt1.Available)

            ' Each global gets a value other than the saved one, so the asserts after
            ' ReadPreferences pass only on stored values.
            allSeasonEpisodes = True
            displayYear = False
            stripParens = False
            sortList = False
            flagLabels(4) = Nothing
            flagKeys(4) = 0
            moviePlayer = Nothing
            dirRedirectFrom = Nothing
            overwrite = 0
            defaultFlag = 8
            exportFields = New Collection
            exportEpisodes = False
            ReadPreferences()

            Assert.False(allSeasonEpisodes)
            Assert.True(displayYear AndAlso stripParens AndAlso sortList AndAlso exportEpisodes)
            Assert.Equal("Kids", flagLabels(4))
            ' Key "k" comes back as the code of upper-case K, and the redirect folder also comes
            ' back upper-cased.
            Assert.Equal(AscW("K"c), CInt(flagKeys(4)))
            Assert.Equal(4, CInt(defaultFlag))
            Assert.Equal("/usr/bin/player", moviePlayer)
            Assert.Equal("M:\MOVIES", dirRedirectFrom)
            Assert.Equal(2, overwrite)
            Assert.Equal({2, 8}, exportFields.Cast(Of Integer)())
        Finally
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\GarteBex\Movie Library\" & sectionName, False)
            flagLabels(4) = Nothing
            flagKeys(4) = 0
            moviePlayer = Nothing
            f.cmnuOpt1.Visible = False
        End Try
    End Sub

    <Fact>
    Public Sub Preferences_KeepsEachCustomFlagAtItsOwnBit_WhenAnEarlierOneIsUnset()
        Fresh()
        ' Slot 5 gets a label while slot 4 stays empty; defaultFlag 8 Or 32 is 40, bits 3 and 5.
        flagLabels(5) = "Later"
        defaultFlag = 8 Or 32
        Dim selected As List(Of String) = Nothing
        Try
            WhenShown(Of Preferences)(Sub(p)
                                          selected = p.lbFlags.SelectedItems.Cast(Of String)().ToList()
                                          p.OK_Button.PerformClick()
                                      End Sub)
            MainWindow().mnuPreferences.PerformClick()

            ' The dialog preselects New and Later from those bits, and OK with nothing changed
            ' must save 40 again, keeping Later on bit 32 though slot 4 has no label.
            Assert.Equal({"New", "Later"}, selected)
            Assert.Equal(8 Or 32, CInt(defaultFlag))
        Finally
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\GarteBex\Movie Library\" & sectionName, False)
            flagLabels(5) = Nothing
            MainWindow().cmnuOpt2.Visible = False
        End Try
    End Sub

    <Fact>
    Public Sub Preferences_RefusesAReservedKey_AndTheSameKeyTwice()
        Fresh()
        Dim key1 As String = Nothing
        Dim stillOpen As Boolean
        WhenShown(Of Preferences)(Sub(p)
                                      ' A reserved letter is refused at once: the box is empty
                                      ' right after "w" is typed, and the reason goes to the
                                      ' status log.
                                      p.tbKey1.Text = "w"
                                      key1 = p.tbKey1.Text
                                      p.tbKey1.Text = "k"
                                      ' The same letter in two boxes, differing only in case,
                                      ' counts as a duplicate, so OK leaves the dialog open and
                                      ' Cancel is what closes it.
                                      p.tbKey2.Text = "K"
                                      p.OK_Button.PerformClick()
                                      stillOpen = p.Visible
                                      p.Cancel_Button.PerformClick()
                                  End Sub)
        MainWindow().mnuPreferences.PerformClick()

        Assert.Equal("", key1)
        Assert.Contains("W, D, S and N are reserved for Watched, Don't Watch, Watch Soon and New", Status())
        Assert.Contains("Accelerator Keys must be unique.", Status())
        Assert.True(stillOpen)
    End Sub

    <Fact>
    Public Sub Print_GoesOnToANewPageWhenAPageIsFull_InEachListingType()
        Dim f As mainForm = Library()
        printFont = New Font("Arial", 12)
        ' printItemCount is private, so reflection resets it before each listing type and reads it
        ' after the last page.
        Dim itemCount As Reflection.FieldInfo = f.GetType().GetField("printItemCount", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        For Each type As listingType In {listingType.singleLine, listingType.summary, listingType.detailed}
            printListingType = type
            itemCount.SetValue(f, 0)
            ' At most 10 pages are counted, so a page that never clears HasMorePages still ends
            ' the loop.
            Dim pages As Integer = 0
            Dim page As Printing.PrintPageEventArgs
            Do
                ' Each pass prints one page on a fresh 850 by 1100 bitmap; the check scans the
                ' 50-pixel strip left of the margin, pixel p at x = p Mod 50 and y = p \ 50, so p
                ' = 120 is x 20, y 2.
                Dim paper As New Bitmap(850, 1100)
                ' The margin box is only 50 pixels tall, so a page holds few entries and each
                ' listing type must break onto at least a second page.
                page = New Printing.PrintPageEventArgs(Graphics.FromImage(paper), New Rectangle(50, 50, 700, 50), New Rectangle(0, 0, 850, 1100), Nothing)
                CallPrivate(f, "pd_PrintPage", f, page)
                page.Graphics.Dispose()
                pages += 1
                ' Nothing is printed left of the margin, an episode without a cover included.
                Assert.DoesNotContain(Enumerable.Range(0, 50 * 1100), Function(p) paper.GetPixel(p Mod 50, p \ 50).A <> 0)
            Loop While page.HasMorePages AndAlso pages < 10

            ' With four entries, two to four pages are allowed, and the counter must show every
            ' entry printed.
            Assert.InRange(pages, 2, f.lvMovies.Items.Count)
            Assert.Equal(f.lvMovies.Items.Count, CInt(itemCount.GetValue(f)))
        Next
    End Sub

    <Fact>
    Public Sub StatusList_DoubleClick_ShowsEveryLine_AndAboutTheVersion()
        Dim f As mainForm = MainWindow()
        Fresh()
        ' The StatusMessages window must list exactly these two lines, in the order they were
        ' logged.
        LogStatus("First line")
        LogStatus("Second line")
        Dim lines As New List(Of String)
        Dim version As String = Nothing
        WhenShown(Of StatusMessages)(Sub(s)
                                         lines.AddRange(s.lbStatus.Items.Cast(Of String)())
                                         s.Close()
                                     End Sub)
        ' The mouse event carries the left button and two clicks, as a double-click does.
        CallPrivate(f, "lbStatus_MouseDoubleClick", f.lbStatus, New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0))
        WhenShown(Of AboutBox)(Sub(a)
                                   version = a.LabelVersion.Text
                                   a.Close()
                               End Sub)
        f.mnuAbout.PerformClick()

        Assert.Equal({"First line", "Second line"}, lines)
        Assert.Equal("Version 2.9", version)
    End Sub

End Class
