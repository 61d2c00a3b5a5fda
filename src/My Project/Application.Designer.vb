Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.ECUS4NETUpdater.frmMain
        End Sub

    End Class

End Namespace
