Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.MSN_Virus_Remover.frmMain
        End Sub
    End Class
End Namespace
