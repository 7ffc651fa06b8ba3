Public Class ListTests

    Private Function Library(ByVal allEpisodes As Boolean) As mainForm
        Dim dir As String = Fresh()
        allSeasonEpisodes = allEpisodes
        Return Imported(dir, "MOVIE.M4V", "EPISODE2.M4V", "EPISODE9.M4V", "EPISODE10.M4V")
    End Function

    Private Sub Press(ByVal f As mainForm, ByVal k As Keys)
        CallPrivate(f, "lvMovies_KeyDown", f.lvMovies, Key(k))
    End Sub

    <Fact>
    Public Sub FlagKeys_SetOneOfTheFourFlags_AndSpaceClearsThem()
        Dim f As mainForm = Library(False)
        SelectOnly("Test Movie")
        Press(f, Keys.W)
        Assert.Equal(1, CInt(LVItoIDX(Entry("Test Movie").Tag).flags))
        Press(f, Keys.S)
        Assert.Equal(4, CInt(LVItoIDX(Entry("Test Movie").Tag).flags))
        flagKeys(4) = AscW("X"c)
        Press(f, Keys.X)
        Assert.Equal(4 Or 16, CInt(LVItoIDX(Entry("Test Movie").Tag).flags))
        Press(f, Keys.Space)
        Assert.Equal(16, CInt(LVItoIDX(Entry("Test Movie").Tag).flags))

        SelectOnly("Test Show Season 1")
        Press(f, Keys.W)
        Dim season As IDXData = LVItoIDX(Entry("Test Show Season 1").Tag)
        Assert.All(GetAllEpisodes(season).Cast(Of Integer)(), Sub(i) Assert.Equal(1, CInt(CType(index(i), IDXData).flags)))
        flagKeys(4) = 0
    End Sub

    <Fact>
    Public Sub CtrlAndAFlagKey_ListsTheEntriesWithThatFlag_AnotherKeyListsAll()
        Dim f As mainForm = Library(True)
        SelectOnly("Test Movie")
        Press(f, Keys.W)

        CallPrivate(f, "lvMovies_KeyUp", f.lvMovies, Key(Keys.Control Or Keys.W))
        Assert.Equal({"Test Movie"}, Listed())
        CallPrivate(f, "lvMovies_KeyUp", f.lvMovies, Key(Keys.Control Or Keys.Q))
        Assert.Equal(4, Listed().Count)
    End Sub

    <Fact>
    Public Sub Delete_OfAnEpisodeLowersItsSeason_OfASeasonTakesItsEpisodes()
        Dim f As mainForm = Library(True)
        SelectOnly("Test Show Season 1 Episode 9")
        Press(f, Keys.Delete)
        Assert.Equal(2, SeasonCount())
        Assert.Equal(3, Listed().Count)

        allSeasonEpisodes = False
        FillLV()
        SelectOnly("Test Show Season 1")
        Press(f, Keys.D)
        Reopen()
        Assert.Equal({"Test Movie"}, Listed())
        Assert.Equal(1, index.Cast(Of IDXData)().Count(Function(i) i.status <> IDXStatus.free))
    End Sub

End Class
