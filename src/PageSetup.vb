Option Compare Text

''' <summary>
''' The print options that ReadPreferences reads back at the next start.
''' </summary>
Public Class PageSetup

    ''' <summary>
    ''' Fills each control from the shared print settings that btnOK_Click writes back, so the
    ''' dialog opens on the values currently in use.
    ''' </summary>
    Private Sub PageSetup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cmbListingType.SelectedIndex = printListingType
        tbHeaderText.Text = headerText
        tbFontFamily.Text = printFont.FontFamily.Name
        tbFontSize.Text = CInt(printFont.Size)
        cbUseLongDesc.Checked = useLongDescription
        tbMaxDescLines.Text = maxDescLines
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        printListingType = cmbListingType.SelectedIndex
        headerText = tbHeaderText.Text
        ' A font size or line count that isn't numeric leaves the old value in place, and the new
        ' font takes the typed family name with the size rounded to a whole number.
        If IsNumeric(tbFontSize.Text) Then printFont = New Font(tbFontFamily.Text, CInt(tbFontSize.Text))
        useLongDescription = cbUseLongDesc.Checked
        If IsNumeric(tbMaxDescLines.Text) Then maxDescLines = CInt(tbMaxDescLines.Text)

        SaveSetting(sectionName, "ListingType", CStr(CInt(printListingType)))
        SaveSetting(sectionName, "HeaderText", headerText)
        SaveSetting(sectionName, "FontFamily", printFont.FontFamily.Name)
        ' The size is stored as a whole number. CInt rounds half to even, so a 10.5-point font is
        ' saved as 10.
        SaveSetting(sectionName, "FontSize", CStr(CInt(printFont.Size)))
        SaveSetting(sectionName, "UseLongDesc", If(useLongDescription, "1", "0"))
        SaveSetting(sectionName, "MaxDescLines", CStr(maxDescLines))
    End Sub

End Class
