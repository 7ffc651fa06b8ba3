Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.MovieLibrary.mainForm
        End Sub

    End Class

End Namespace
