Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.UpCam.FormCam
        End Sub
    End Class
End Namespace
