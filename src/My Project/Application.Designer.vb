Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Snap.SnapOK
        End Sub
    End Class
End Namespace
