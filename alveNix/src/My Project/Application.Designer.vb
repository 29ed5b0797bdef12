Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.alveNix.Regenerator
        End Sub

    End Class

End Namespace
