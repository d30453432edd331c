''' <summary>
''' The main window's start-up, the settings window and the frame-layout editor, through FormDYP as
''' the program builds it, behind the maker's licence check.
''' </summary>
Public Class FormDYPTests
    ''' <summary>
    ''' Reads the value saved on disk, through caiji from the config file at pathstr, as opposed to
    ''' the form's in-memory field.
    ''' </summary>
    Private Shared Function Setting(ByVal form As Cjyp.FormDYP, ByVal name As String) As String
        Return CStr(form.caiji.GetreadonlyXMl(form.pathstr, name))
    End Function

    <Fact>
    Sub StartBehindTheCheckMakesConfigAndDatabaseAndReadsSettings()
        Dim form As Cjyp.FormDYP = StartFormDYP()
        ' StartFormDYP made this fresh folder the current directory, so the paths checked below
        ' are the form's own.
        Dim folder As String = Directory.GetCurrentDirectory()
        Run(Sub()
                Dim app As Object = Cjyp.My.MyProject.Application
                ' This calls the application start-up step by reflection; the main form it picks
                ' must be the same default FormDYP instance.
                CallPrivate(app, "OnCreateMainForm")
                Assert.Same(form, app.GetType().GetProperty("MainForm", BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Public).GetValue(app))
                form.Show()
            End Sub)
        Assert.True(File.Exists(Path.Combine(folder, "config.xml")))
        Assert.True(File.Exists(Path.Combine(folder, "data", "bbsgood_speed.mdb")))
        Assert.True(Directory.Exists(Path.Combine(folder, "downalbum")))
        ' The save-path label shows the prefix "[打开] " followed by the folder and "/downalbum/".
        Assert.Equal("[打开] " & folder & "/downalbum/", form.savepath.Text)
        Assert.Equal("true", form.ad)
        ' The font is kept as name|size|style.
        Assert.Equal("黑体|56|FontStyle.Bold", form.TextFont)
        Assert.Equal("data/shuiyin.png", form.ImgPath)
        Assert.Equal({"151", "700", "467", "587"}, {form.py_y, form.limtWidth, form.limtHeight, form.pic_x})
        Assert.False(form.cutbool)
        Assert.True(form.setdimname.Checked)
    End Sub

    <Fact>
    Sub SettingsWindowShowsAndSavesTheSettings()
        Dim form As Cjyp.FormDYP = StartFormDYP()
        Run(Sub()
                form.Show()
                form.TextColor = "10|20|30"
                CallPrivate(form, "Label1_Click", form.Label1, EventArgs.Empty)
                Dim se As Cjyp.seForm = Cjyp.My.MyProject.Forms.seForm
                Assert.True(se.Visible)
                Assert.True(se.CheckBox1.Checked)
                Assert.False(se.CheckBox2.Checked)
                ' The colour dialog is seeded from TextColor set as "r|g|b" just before the window
                ' opened.
                Assert.Equal(Color.FromArgb(10, 20, 30).ToArgb(), se.ColorDialog1.Color.ToArgb())
                ' The text box font size comes from the 56 in TextFont.
                Assert.Equal(56.0F, se.TextBox1.Font.Size)
                se.CheckBox1.Checked = False
                se.CheckBox7.Checked = True
                se.CheckBox10.Checked = True
                se.NumericUpDown2.Value = 640
                se.TextBox1.Text = "水印字"
                ' Button5 saves the changes and hides the window.
                CallPrivate(se, "Button5_Click", se.Button5, EventArgs.Empty)
                Assert.False(se.Visible)
            End Sub)
        Assert.Equal({"false", "true", "640", "水印字"}, {form.ad, form.WaterMarkOpen, form.TYwidth, form.TextStr})
        ' cutbool flips to True once the window is saved with these boxes changed.
        Assert.True(form.cutbool)
        ' The file holds the new values, and TextColor is written back unchanged.
        Assert.Equal({"false", "true", "true", "640", "水印字", "10|20|30"},
                     {Setting(form, "ad"), Setting(form, "WaterMarkOpen"), Setting(form, "TYwidthOpen"), Setting(form, "TYwidth"), Setting(form, "TextStr"), Setting(form, "TextColor")})
        Dim se2 As New Cjyp.seForm
        Assert.Equal(FontStyle.Bold, se2.getRmStyle("FontStyle.Bold"))
        ' getRmStyle accepts both the "FontStyle.Bold" form and a comma list, combining the flags.
        Assert.Equal(FontStyle.Bold Or FontStyle.Italic, se2.getRmStyle("Bold, Italic"))
    End Sub

    <Fact>
    Sub LayoutEditorLoadsSavesAndRestores()
        Dim form As Cjyp.FormDYP = StartFormDYP()
        Run(Sub()
                form.Show()
                Dim ts As Cjyp.FormTypeset = Cjyp.My.MyProject.Forms.FormTypeset
                ts.Show()
                ' The start positions follow the settings: y 151 is py_y and x 587 is pic_x.
                Assert.Equal(New Point(25, 151), ts.PictureBox2.Location)
                Assert.Equal(New Point(587, 97), ts.PictureBox1.Location)
                Assert.True(ts.CheckBox1.Checked)
                ' A logo dragged 30 px right and 10 down, then hidden.
                CallPrivate(ts, "PictureBox1_MouseDown", ts.PictureBox1, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
                ' With the left button down at (5,5) and then moved to (35,15), the logo shifts by
                ' (30,10): 587+30 = 617 and 97+10 = 107.
                CallPrivate(ts, "PictureBox1_MouseMove", ts.PictureBox1, New MouseEventArgs(MouseButtons.Left, 0, 35, 15, 0))
                Assert.Equal(New Point(617, 107), ts.PictureBox1.Location)
                ts.CheckBox3.Checked = False
                ' The click handler reads the unchecked box and hides the logo.
                CallPrivate(ts, "CheckBox3_Click", ts.CheckBox3, EventArgs.Empty)
                Assert.False(ts.PictureBox1.Visible)
                ' 还原 drops what was not saved.
                CallPrivate(ts, "Button6_Click", ts.Button6, EventArgs.Empty)
                Assert.Equal(New Point(587, 97), ts.PictureBox1.Location)
                Assert.True(ts.CheckBox3.Checked And ts.PictureBox1.Visible)
                CallPrivate(ts, "PictureBox1_MouseDown", ts.PictureBox1, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
                CallPrivate(ts, "PictureBox1_MouseMove", ts.PictureBox1, New MouseEventArgs(MouseButtons.Left, 0, 35, 15, 0))
                ts.CheckBox3.Checked = False
                ' Button5 saves the dragged position and the unchecked box, then closes the
                ' editor.
                CallPrivate(ts, "Button5_Click", ts.Button5, EventArgs.Empty)
                Assert.False(ts.Visible)
            End Sub)
        Assert.Equal({"617", "107", "false"}, {Setting(form, "pic_x"), Setting(form, "pic_y"), Setting(form, "boolpicmark")})
        ' The form's own field is updated as well as the file.
        Assert.Equal("false", form.boolpicmark)
    End Sub
End Class
