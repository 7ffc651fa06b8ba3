Option Compare Text

''' <summary>
''' Orders list items by their text, descending while sortDescending is set.
''' </summary>
Friend Class ListViewItemComparer
    Implements IComparer

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim result As Integer = String.Compare(CType(x, ListViewItem).Text, CType(y, ListViewItem).Text, StringComparison.CurrentCultureIgnoreCase)
        If sortDescending Then Return -result
        Return result
    End Function
End Class

''' <summary>
''' Orders index entries by their position in the index.
''' </summary>
Friend Class IDXSubsComparer
    Implements IComparer

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Return CType(x, IDXData).idxSub.CompareTo(CType(y, IDXData).idxSub)
    End Function
End Class

''' <summary>
''' Orders episode items by the episode number of the entry in their Tag, so 10 follows 9.
''' </summary>
Friend Class EpisodeItemComparer
    Implements IComparer

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Return CType(CType(x, ListViewItem).Tag, IDXData).apd.TVEpisode.CompareTo(CType(CType(y, ListViewItem).Tag, IDXData).apd.TVEpisode)
    End Function
End Class
