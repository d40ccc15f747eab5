Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.JK_ImportEDK_rVAT.Form1
        End Sub
    End Class
End Namespace
