Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            ' Makes Form1's default instance, the one other forms reach through DefInstance, the
            ' startup form.
            MainForm = Form1.DefInstance
        End Sub
    End Class
End Namespace
