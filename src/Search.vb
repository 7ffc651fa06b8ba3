Option Compare Text

Public Class Search

    Private Sub Search_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' mnuSearch_Click reads the flag list by position: 0 no flag filter, 1 no flags, 2 neither
        ' Watched nor Never Watch, 3 to 6 the four fixed flags, then the custom flags by name.
        lbFlags.Items.Add("Any")
        lbFlags.Items.Add("No Flags")
        lbFlags.Items.Add("Not Watched or Never Watch")
        For i As Integer = 0 To 7
            If flagLabels(i) IsNot Nothing Then lbFlags.Items.Add(flagLabels(i))
        Next
        lbFlags.SelectedIndex = 0

        lbGenre.Items.Add("*All*")
        For Each genre As String In userGenres
            lbGenre.Items.Add(genre)
        Next
        lbGenre.SetSelected(0, True)
    End Sub

End Class
