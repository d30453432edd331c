Public Class seForm

    ''' <summary>
    ''' Turns a stored font style into a FontStyle. It accepts "FontStyle.Bold" as createXML writes
    ''' it, and "Bold" or "Bold, Italic" as Font.Style.ToString writes it. Empty text gives Regular.
    ''' </summary>
    Public Function getRmStyle(ByVal stylestr As String) As FontStyle
        stylestr = Trim(Replace(stylestr, "FontStyle.", ""))
        If stylestr = "" Then Return FontStyle.Regular
        Return [Enum].Parse(GetType(FontStyle), stylestr, True)
    End Function

    Private Sub seForm_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' The form is hidden, not closed, so it refills from FormDYP each time it is shown and
        ' unsaved changes are dropped.
        If Not Me.Visible Then Exit Sub
        CheckBox1.Checked = (FormDYP.ad = "true")
        CheckBox2.Checked = (FormDYP.viewinie = "true")
        CheckBox3.Checked = (FormDYP.creatfile = "true")
        CheckBox4.Checked = (FormDYP.creatalbumfile = "true")
        CheckBox5.Checked = (FormDYP.openondown = "true")
        CheckBox6.Checked = (FormDYP.openquicksearch = "true")

        CheckBox7.Checked = (FormDYP.WaterMarkOpen = "true")
        NumericUpDown1.Value = ToRange(FormDYP.Transparentvalue, NumericUpDown1)
        CheckBox8.Checked = (FormDYP.TextMark = "true")
        TextBox1.Text = FormDYP.TextStr
        ' TextFont is "name|size|style" and TextColor "r|g|b". Split on Nothing gives one empty
        ' part, so unread settings leave the dialogs as they are. TextBox1 holds the font that Save
        ' writes; it is set directly because Mono's FontDialog turns sizes missing from its size
        ' list (56 for example) into 6.
        Dim fontarr() As String = Split(FormDYP.TextFont, "|")
        If fontarr.Length >= 3 Then
            TextBox1.Font = New Font(fontarr(0), CSng(fontarr(1)), getRmStyle(fontarr(2)))
            FontDialog1.Font = TextBox1.Font
        End If
        Dim colorarr() As String = Split(FormDYP.TextColor, "|")
        If colorarr.Length >= 3 Then ColorDialog1.Color = Color.FromArgb(CInt(colorarr(0)), CInt(colorarr(1)), CInt(colorarr(2)))
        TextBox1.ForeColor = ColorDialog1.Color
        CheckBox9.Checked = (FormDYP.ImgMark = "true")
        TextBox2.Text = FormDYP.ImgPath
        CheckBox10.Checked = FormDYP.cutbool
        NumericUpDown2.Value = ToRange(FormDYP.TYwidth, NumericUpDown2)
        NumericUpDown3.Value = ToRange(FormDYP.SaveQuality, NumericUpDown3)
        CheckBox11.Checked = (FormDYP.BorderOpen = "true")
    End Sub

    ' Empty or non-numeric text gives 0. The value is kept inside the box's range.
    Private Function ToRange(ByVal numstr As String, ByVal box As NumericUpDown) As Decimal
        Return Math.Max(box.Minimum, Math.Min(box.Maximum, CDec(Val(numstr))))
    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If FontDialog1.ShowDialog() = DialogResult.OK Then TextBox1.Font = FontDialog1.Font
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If ColorDialog1.ShowDialog() = DialogResult.OK Then TextBox1.ForeColor = ColorDialog1.Color
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then TextBox2.Text = OpenFileDialog1.FileName
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' FormTypeset saves ImgPath and TextFont itself. This form is hidden first so that it
        ' refills from FormDYP when shown again and cannot save older values over them.
        Me.Hide()
        FormTypeset.Show()
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        FormDYP.ad = LCase(CheckBox1.Checked.ToString)
        FormDYP.viewinie = LCase(CheckBox2.Checked.ToString)
        FormDYP.creatfile = LCase(CheckBox3.Checked.ToString)
        FormDYP.creatalbumfile = LCase(CheckBox4.Checked.ToString)
        FormDYP.openondown = LCase(CheckBox5.Checked.ToString)
        FormDYP.openquicksearch = LCase(CheckBox6.Checked.ToString)
        FormDYP.WaterMarkOpen = LCase(CheckBox7.Checked.ToString)
        FormDYP.Transparentvalue = CInt(NumericUpDown1.Value).ToString
        FormDYP.TextMark = LCase(CheckBox8.Checked.ToString)
        FormDYP.TextStr = TextBox1.Text
        FormDYP.TextFont = TextBox1.Font.FontFamily.Name & "|" & TextBox1.Font.Size.ToString & "|" & TextBox1.Font.Style.ToString()
        FormDYP.TextColor = ColorDialog1.Color.R & "|" & ColorDialog1.Color.G & "|" & ColorDialog1.Color.B
        FormDYP.ImgMark = LCase(CheckBox9.Checked.ToString)
        FormDYP.ImgPath = TextBox2.Text
        FormDYP.cutbool = CheckBox10.Checked
        FormDYP.TYwidth = CInt(NumericUpDown2.Value).ToString
        FormDYP.SaveQuality = CInt(NumericUpDown3.Value).ToString
        FormDYP.BorderOpen = LCase(CheckBox11.Checked.ToString)

        ' Each name must sit at the same index as its value.
        Dim tagName() As String = {"ad", "viewinie", "creatfile", "creatalbumfile", "openondown", "openquicksearch", _
            "WaterMarkOpen", "Transparent", "TextMark", "TextStr", "TextFont", "TextColor", _
            "ImgMark", "ImgPath", "TYwidthOpen", "TYwidth", "SaveQuality", "BorderOpen"}
        Dim tagValue() As String = {FormDYP.ad, FormDYP.viewinie, FormDYP.creatfile, FormDYP.creatalbumfile, FormDYP.openondown, FormDYP.openquicksearch, _
            FormDYP.WaterMarkOpen, FormDYP.Transparentvalue, FormDYP.TextMark, FormDYP.TextStr, FormDYP.TextFont, FormDYP.TextColor, _
            FormDYP.ImgMark, FormDYP.ImgPath, LCase(FormDYP.cutbool.ToString), FormDYP.TYwidth, FormDYP.SaveQuality, FormDYP.BorderOpen}
        FormDYP.caiji.modifXML(FormDYP.pathstr, "Config", tagName, tagValue)
        Me.Hide()
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Me.Hide()
    End Sub
End Class
