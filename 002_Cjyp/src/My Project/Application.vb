Namespace My
    ' The start: the main form is the default instance FormDYP, the one the other forms read.
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Cjyp.My.Forms.FormDYP
        End Sub
    End Class
End Namespace
