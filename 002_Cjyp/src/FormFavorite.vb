Public Class FormFavorite

    ''' <summary>
    ''' Empties the fields. FormDYP calls this each time it shows the form.
    ''' </summary>
    Public Sub Favoriteinit()
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' addtoaccess splits the text on "|" into name, album and QQ, and its own message boxes
        ' report the result.
        FormDYP.addtoaccess(Trim(TextBox1.Text) & "|" & Trim(TextBox2.Text) & "|" & Trim(TextBox3.Text))
    End Sub
End Class
