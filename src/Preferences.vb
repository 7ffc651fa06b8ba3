' Copies shared settings into the dialog's controls on load and checks the accelerator keys, the
' day count and the flag selection when OK is pressed. The selected flag items are then folded
' into the defaultFlag bitmask. Export choices live in seExportFields and seExportEpisodes. They
' are seeded on load and replaced only when the SetExport dialog returns OK. Text comparison mode
' makes string equality ignore case, which the key checks rely on.
Option Compare Text

Imports System.Windows.Forms


Public Class Preferences

    ''' <summary>
    ''' Holds the export list indices chosen in SetExport, each keyed by its own index as a string.
    ''' </summary>
    Friend seExportFields As New Collection
    Friend seExportEpisodes As Boolean

    Private Sub Preferences_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        seExportFields = exportFields
        seExportEpisodes = exportEpisodes
        cbAllEpisodes.Checked = allSeasonEpisodes
        cbUpdateiTunes.Checked = updateiTunes
        ' When update checking is off, tbCheckDays keeps whatever text it starts with.
        If checkForUpdates Then
            cbCheckForUpdates.Checked = True
            tbCheckDays.Text = checkForUpdateDays
        End If
        cbDisplayYear.Checked = displayYear
        cbStripParens.Checked = stripParens
        cbSort.Checked = sortList
        cbMLDroid.Checked = MLDroid
        cbAnswerYes.Checked = answerYesOnErrors
        cbautoITunes.Checked = autoITunes
        tbFlag1.Text = flagLabels(4)
        tbFlag2.Text = flagLabels(5)
        tbFlag3.Text = flagLabels(6)
        tbFlag4.Text = flagLabels(7)
        ' Custom labels follow the four fixed items, so list index i matches bit i of defaultFlag.
        ' An unset label before the last set one keeps its place as an empty item.
        Dim lastLabel As Integer = Array.FindLastIndex(flagLabels, Function(l) l IsNot Nothing)
        If lastLabel >= 4 Then lbFlags.Items.Add(flagLabels(4) & "")
        If lastLabel >= 5 Then lbFlags.Items.Add(flagLabels(5) & "")
        If lastLabel >= 6 Then lbFlags.Items.Add(flagLabels(6) & "")
        If lastLabel >= 7 Then lbFlags.Items.Add(flagLabels(7) & "")
        ' A zero key means none is assigned, so the box stays empty. Any other value is shown as
        ' the character ChrW gives for it.
        If flagKeys(4) Then tbKey1.Text = ChrW(flagKeys(4))
        If flagKeys(5) Then tbKey2.Text = ChrW(flagKeys(5))
        If flagKeys(6) Then tbKey3.Text = ChrW(flagKeys(6))
        If flagKeys(7) Then tbKey4.Text = ChrW(flagKeys(7))

        If Not dirRedirectFrom Is Nothing Then tbDirRedirectFrom.Text = dirRedirectFrom
        If Not dirRedirectTo Is Nothing Then tbDirRedirectTo.Text = dirRedirectTo

        If Not moviePlayer Is Nothing Then tbMoviePlayer.Text = moviePlayer

        ' Bit i of defaultFlag selects item i. For example, 18 (binary 10010) selects items 1 and
        ' 4.
        For i As Integer = 0 To lbFlags.Items.Count - 1
            If defaultFlag And (1 << i) Then lbFlags.SetSelected(i, True)
        Next

        ' The stored overwrite value is used directly as the combo box index.
        cbOverwrite.SelectedIndex = overwrite

    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        ' Validate
        Dim errs As Boolean
        ' Empty boxes are skipped so that several unassigned keys don't clash. Because of Option
        ' Compare Text, "a" and "A" count as duplicates.
        If tbKey1.Text <> "" Then
            If tbKey1.Text = tbKey2.Text Then GoTo errHndlr
            If tbKey1.Text = tbKey3.Text Then GoTo errHndlr
            If tbKey1.Text = tbKey4.Text Then GoTo errHndlr
        End If
        If tbKey2.Text <> "" Then
            If tbKey2.Text = tbKey3.Text Then GoTo errHndlr
            If tbKey2.Text = tbKey4.Text Then GoTo errHndlr
        End If
        If tbKey3.Text <> "" AndAlso tbKey3.Text = tbKey4.Text Then GoTo errHndlr
        ' An empty day count passes; only non-empty, non-numeric text is rejected.
        If tbCheckDays.Text <> "" AndAlso _
            IsNumeric(tbCheckDays.Text) = False Then
            LogError("Number of days to check must be numeric.")
            Exit Sub
        End If
        ' errs records that one of items 0 to 3 has already been seen. If items 0 and 2 are both
        ' selected, the error fires at i = 2 and the dialog stays open.
        For i As Integer = 0 To 3
            If lbFlags.SelectedIndices.Contains(i) Then
                If errs Then
                    LogError("Only 1 of the first 4 flags can be checked.")
                    Exit Sub
                Else
                    errs = True
                End If
            End If
        Next

        ' Items 1 and 5 selected give 2 Or 32 = 34. With the four fixed items plus at most four
        ' labels, the indices stay within 0 to 7, so the result fits the CByte.
        defaultFlag = 0
        For Each i As Integer In lbFlags.SelectedIndices
            defaultFlag = CByte(defaultFlag Or (1 << i))
        Next

        DialogResult = DialogResult.OK
        Close()
        Exit Sub

' Every duplicate-key GoTo lands here; the error is logged and the dialog stays open.
errHndlr:
        LogError("Accelerator Keys must be unique.")
        Exit Sub
    End Sub


    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click

        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()

    End Sub

    ''' <summary>
    ''' Clearing the box on KeyDown, before the typed character is inserted, leaves each box holding
    ''' only the latest key.
    ''' </summary>
    Private Sub tbKey1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbKey1.KeyDown

        tbKey1.Text = ""
    End Sub

    Private Sub tbKey2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbKey2.KeyDown

        tbKey2.Text = ""
    End Sub

    Private Sub tbKey3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbKey3.KeyDown

        tbKey3.Text = ""
    End Sub

    Private Sub tbKey4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbKey4.KeyDown

        tbKey4.Text = ""
    End Sub

    ''' <summary>
    ''' Setting tb.Text raises TextChanged again. On that second pass the text is already upper
    ''' case, so it is set to the same value. Under Option Compare Text, a lowercase "w" also
    ''' matches "W" and is cleared.
    ''' </summary>
    Private Sub tbKey_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbKey1.TextChanged, tbKey2.TextChanged, tbKey3.TextChanged, tbKey4.TextChanged
        Dim tb As TextBox = CType(sender, TextBox)

        If tb.Text = "W" OrElse tb.Text = "D" OrElse tb.Text = "S" _
            OrElse tb.Text = "N" OrElse tb.Text = "V" Then
            LogError("W, D, S and N are reserved for Watched, Don't Watch, Watch Soon and New")
            tb.Text = ""
        Else
            tb.Text = tb.Text.ToUpper
        End If

    End Sub

    ''' <summary>
    ''' The file must already exist; the chosen path replaces the player text.
    ''' </summary>
    Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Dim ofd As New OpenFileDialog
        ofd.CheckFileExists = True
        ofd.Multiselect = False
        If ofd.ShowDialog = Windows.Forms.DialogResult.OK Then
            tbMoviePlayer.Text = ofd.FileName
        End If

    End Sub

    ''' <summary>
    ''' The stored indices are preselected in SetExport. On OK, a fresh Collection is built from the
    ''' selection. On Cancel, the previous choices are kept.
    ''' </summary>
    Private Sub btnSetExport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSetExport.Click

        Dim exp As Integer
        Dim SE As New SetExport
        For Each exp In seExportFields
            SE.lbExportFields.SetSelected(exp, True)
        Next
        SE.cbExportEpisodes.Checked = seExportEpisodes

        If SE.ShowDialog() = Windows.Forms.DialogResult.OK Then
            seExportFields = New Collection
            For Each exp In SE.lbExportFields.SelectedIndices
                seExportFields.Add(exp, CStr(exp))
            Next
            If SE.cbExportEpisodes.Checked Then
                seExportEpisodes = True
            Else
                seExportEpisodes = False
            End If
        End If
    End Sub

End Class
