Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.ValraFen.MainForm
        End Sub

    End Class

End Namespace
