Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.fixOperaFlash.mForm
        End Sub

    End Class

End Namespace
