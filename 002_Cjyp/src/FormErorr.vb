Public Class FormErorr

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        FormDYP.SaveError(TextBox1.Text, TextBox2.Text, TextBox3.Text)
        MsgBox("提交成功")
        ' The form is hidden, not closed, so the fields are emptied for the next report.
        TextBox1.Text = "" : TextBox2.Text = "" : TextBox3.Text = ""
        Me.Hide()
    End Sub
End Class
