''' <summary>
''' Closes the dialog with an OK or Cancel result for its caller to read.
''' </summary>
Public Class SetExport

	Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		' Set before Close so the caller sees OK as the result.
		Me.DialogResult = Windows.Forms.DialogResult.OK
		Me.Close()
	End Sub

	Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Me.DialogResult = Windows.Forms.DialogResult.Cancel
		Me.Close()
	End Sub

End Class
