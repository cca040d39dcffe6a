Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Daisy.fmDaisy
        End Sub

    End Class

End Namespace
