Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.MT2501.mFrmMT2501
        End Sub
    End Class
End Namespace
