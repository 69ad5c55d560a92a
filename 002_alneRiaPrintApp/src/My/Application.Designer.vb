Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.alneRia.PrintApp.FrmMain
        End Sub

    End Class

End Namespace
