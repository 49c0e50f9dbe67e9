Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.BatchIt.Form
        End Sub

    End Class

End Namespace
