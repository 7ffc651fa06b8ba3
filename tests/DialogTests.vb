Public Class DialogTests

    Private Function Library() As mainForm
        Dim dir As String = Fresh()
        allSeasonEpisodes = True
        Return Imported(dir, "MOVIE.M4V", "EPISODE10.M4V", "EPISODE2.M4V", "EPISODE9.M4V")
    End Function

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
        userGenres.Clear()
        userGenres.Add("Comedy", "Comedy")
        userGenres.Add("Drama", "Drama")

        Assert.Equal(3, SearchFor(Sub(s)
                                      s.tbTitle.Text = "episode"
                                      s.lbFlags.SelectedIndex = 6
                                  End Sub).Count)
        Assert.Empty(SearchFor(Sub(s)
                                   s.tbTitle.Text = "episode"
                                   s.lbFlags.SelectedIndex = 3
                               End Sub))
        Assert.Equal({"Test Movie"}, SearchFor(Sub(s)
                                                   s.tbStartYear.Text = "2000"
                                                   s.tbEndYear.Text = "2002"
                                               End Sub))
        Assert.Equal(3, SearchFor(Sub(s)
                                      s.lbGenre.ClearSelected()
                                      s.lbGenre.SelectedItem = "Comedy"
                                  End Sub).Count)
        Assert.Equal({"Test Movie"}, SearchFor(Sub(s) s.cmbKind.SelectedItem = "Movie"))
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
        MainWindow().mnuPageSetup.PerformClick()
        printListingType = listingType.singleLine
        headerText = ""
        useLongDescription = False
        maxDescLines = 0
        printFont = New Font("Arial", 20)

        ReadPreferences()

        Assert.Equal(listingType.detailed, printListingType)
        Assert.Equal("My Movies", headerText)
        Assert.True(useLongDescription)
        Assert.Equal(4, maxDescLines)
        Assert.Equal(9, CInt(printFont.Size))
    End Sub

    <Fact>
    Public Sub ColumnClick_SortsDownThenUp()
        Dim f As mainForm = Library()
        CallPrivate(f, "lvMovies_ColumnClick", f.lvMovies, New ColumnClickEventArgs(0))
        Dim down As List(Of String) = Listed()
        CallPrivate(f, "lvMovies_ColumnClick", f.lvMovies, New ColumnClickEventArgs(0))

        Assert.Equal(down.OrderByDescending(Function(s) s, StringComparer.CurrentCultureIgnoreCase), down)
        Assert.Equal(down.OrderBy(Function(s) s, StringComparer.CurrentCultureIgnoreCase), Listed())
    End Sub

    <Fact>
    Public Sub TVSeriesWindow_ListsEpisodesInOrder_AndHandsTheirFlagsBack()
        Dim f As mainForm = Library()
        allSeasonEpisodes = False
        FillLV()
        moviePlayer = "true"
        SelectOnly("Test Show Season 1")
        Dim episodes As List(Of String) = Nothing
        WhenShown(Of TVSeries)(Sub(t)
                                   episodes = t.lvEpisodes.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text.Trim()).ToList()
                                   For Each i As ListViewItem In t.lvEpisodes.Items
                                       i.Selected = True
                                   Next
                                   t.cmnuWatched.PerformClick()
                                   t.Close()
                               End Sub)

        CallPrivate(f, "lvMovies_Doubleclick", f.lvMovies, EventArgs.Empty)

        Assert.Equal({"Test Show Season 1 Episode 2", "Test Show Season 1 Episode 9", "Test Show Season 1 Episode 10"}, episodes)
        Assert.Equal(1, CInt(CType(Entry("Test Show Season 1").Tag, IDXData).flags))
    End Sub

End Class
