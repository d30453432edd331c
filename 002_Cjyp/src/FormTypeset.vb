''' <summary>
''' Lays out a composed picture for editing: a background image on Panel1, a photo in PictureBox2, a
''' logo in PictureBox1 and a text label in Label1. initTypeset reads the saved settings held on
''' FormDYP (image paths, positions, sizes, "true"/"false" flags and the font) and places the
''' controls, putting default files in place of blank paths. The user can then drag the controls,
''' scale them by 1% steps, swap images through one shared file dialog and toggle parts on or off.
''' Button5 copies the control state back into FormDYP, writes it to the XML config through
''' FormDYP.caiji.modifXML and then hides the form. Nothing reaches FormDYP until that save, so
''' Button6 can reload the last saved layout.
''' </summary>
Public Class FormTypeset
    ''' <summary>
    ''' These fallback files are relative paths, so Image.FromFile resolves them against the
    ''' process's current directory.
    ''' </summary>
    Private DefaultBg As String = "data/background.jpg"
    Private DefaultLogo As String = "data/shuiyin.png"
    Private DefaultProPic As String = "data/default.jpg"

    Private Sub FormTypeset_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        initTypeset()
    End Sub

    Public Sub initTypeset()

        ' TextFont is stored as "family|size|style", the format Save writes. The split needs all
        ' three parts. CSng keeps a fractional size such as "10.5".
        Dim FontName() As String = FormDYP.TextFont.Split("|")
        Dim lsfont As New Font(FontName(0), CSng(FontName(1)), seForm.getRmStyle(FontName(2)))
        FontDialog1.Font = lsfont
        ' Both dialogs now share one Font object, and Label1 later takes its font from
        ' FontDialog1.
        seForm.FontDialog1.Font = lsfont

        ' A blank or whitespace-only path is replaced with the default and written back to
        ' FormDYP, so the default is the value saved on the next Button5. lsBg keeps the path that
        ' Button5 will save.
        If String.IsNullOrEmpty(Trim(FormDYP.BorderImgPath)) Then FormDYP.BorderImgPath = DefaultBg
        lsBg = FormDYP.BorderImgPath
        ' The old image is kept until the new one is assigned and then disposed. Image.FromFile
        ' holds its file open until the image is disposed, so this releases the previously shown
        ' file.
        Dim oldBg As Image = Panel1.BackgroundImage
        Panel1.BackgroundImage = Image.FromFile(FormDYP.BorderImgPath)
        If oldBg IsNot Nothing Then oldBg.Dispose()

        If String.IsNullOrEmpty(Trim(FormDYP.FatherBmp)) Then FormDYP.FatherBmp = DefaultProPic
        lspropic = FormDYP.FatherBmp
        Dim oldPic As Image = PictureBox2.Image
        ' Button5 stores boolcut as the lowercased Boolean text, so it is either "true" or
        ' "false". Both branches use the saved limtWidth x limtHeight size. StretchImage fills
        ' that box and ignores the aspect ratio, while Zoom keeps the ratio.
        If FormDYP.boolcut = "true" Then
            PictureBox2.Size = New Drawing.Size(FormDYP.limtWidth, FormDYP.limtHeight)
            PictureBox2.SizeMode = PictureBoxSizeMode.StretchImage
            PictureBox2.Image = Image.FromFile(FormDYP.FatherBmp)
            CheckBox1.Checked = True
        Else
            PictureBox2.Size = New Drawing.Size(FormDYP.limtWidth, FormDYP.limtHeight)
            PictureBox2.SizeMode = PictureBoxSizeMode.Zoom
            PictureBox2.Image = Image.FromFile(FormDYP.FatherBmp)
            CheckBox1.Checked = False
        End If
        If oldPic IsNot Nothing Then oldPic.Dispose()
        PictureBox2.Location = New Drawing.Point(FormDYP.py_x, FormDYP.py_y)

        If String.IsNullOrEmpty(Trim(FormDYP.ImgPath)) Then FormDYP.ImgPath = DefaultLogo
        lslogo = FormDYP.ImgPath
        Dim img As Image
        img = Image.FromFile(FormDYP.ImgPath)
        Dim oldLogo As Image = PictureBox1.Image
        PictureBox1.Image = img
        If oldLogo IsNot Nothing Then oldLogo.Dispose()
        PictureBox1.Size = New Drawing.Point(FormDYP.pic_Lwidth, FormDYP.pic_Lheight)
        PictureBox1.Location = New Drawing.Point(FormDYP.pic_x, FormDYP.pic_y)
        PictureBox1.SizeMode = PictureBoxSizeMode.Zoom

        ' The button's caption is its toggle state in Button8_Click. Resetting it here makes the
        ' next click apply the stored size.
        Button8.Text = "记忆大小"
        ' Only the exact text "false" hides the logo. Any other value, including an empty one,
        ' shows it.
        If FormDYP.boolpicmark = "false" Then
            PictureBox1.Visible = False

            CheckBox3.Checked = False
        Else
            PictureBox1.Visible = True

            CheckBox3.Checked = True
        End If

        ' The colour comes from seForm's colour dialog and is not part of the settings this form
        ' saves.
        Label1.Location = New Drawing.Point(FormDYP.text_x, FormDYP.text_y)
        Label1.ForeColor = seForm.ColorDialog1.Color
        Label1.Font = FontDialog1.Font


        ' This follows the same rule as boolpicmark: only "false" hides the label.
        If FormDYP.booltextmark = "false" Then
            Label1.Visible = False
            CheckBox2.Checked = False

        Else
            Label1.Visible = True
            CheckBox2.Checked = True

        End If

    End Sub

    ''' <summary>
    ''' Shared drag anchor for all three draggable controls. MouseDown stores the cursor offset
    ''' inside the pressed control, and MouseMove moves that control so the cursor stays at the same
    ''' offset.
    ''' </summary>
    Private msite_x As Integer = 0
    Private msite_y As Integer = 0

    Private Sub PictureBox2_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox2.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            msite_x = e.X
            msite_y = e.Y
        End If

    End Sub

    Private Sub PictureBox2_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox2.MouseMove

        ' Traced example: with the press at (10,10) and the mouse now at (15,12), the box moves 5
        ' right and 2 down. The > 0 tests mean that a press on the control's left or top pixel row
        ' starts no drag.
        If e.Button = Windows.Forms.MouseButtons.Left And msite_x > 0 And msite_y > 0 Then
            PictureBox2.Location = New Point(PictureBox2.Location.X + e.X - msite_x, PictureBox2.Location.Y + e.Y - msite_y)
        End If

    End Sub

    Private Sub PictureBox1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            msite_x = e.X
            msite_y = e.Y
        End If
    End Sub

    Private Sub PictureBox1_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left And msite_x > 0 And msite_y > 0 Then
            PictureBox1.Location = New Point(PictureBox1.Location.X + e.X - msite_x, PictureBox1.Location.Y + e.Y - msite_y)
        End If

    End Sub

    Private Sub Label1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Label1.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            msite_x = e.X
            msite_y = e.Y
        End If
    End Sub

    Private Sub Label1_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Label1.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left And msite_x > 0 And msite_y > 0 Then
            Label1.Location = New Point(Label1.Location.X + e.X - msite_x, Label1.Location.Y + e.Y - msite_y)
        End If
    End Sub

    ''' <summary>
    ''' Enlarges the logo box by 1%, converting the Double result to Integer. A width of 200 becomes
    ''' 202, and Button4 makes it 198.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim img11 As Image
        img11 = PictureBox1.Image
        Dim every_w As Double = 0.01
        PictureBox1.Width = PictureBox1.Width * (1 + every_w)
        PictureBox1.Height = PictureBox1.Height * (1 + every_w)
        PictureBox1.Image = img11
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim img11 As Image
        img11 = PictureBox1.Image
        Dim every_w As Double = 0.01
        PictureBox1.Width = PictureBox1.Width * (1 - every_w)
        PictureBox1.Height = PictureBox1.Height * (1 - every_w)
        PictureBox1.Image = img11
    End Sub

    ''' <summary>
    ''' Uses the same 1% step on the photo box. Button2 is its shrinking counterpart.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim img11 As Image
        img11 = PictureBox2.Image
        Dim every_w As Double = 0.01
        PictureBox2.Width = PictureBox2.Width * (1 + every_w)
        PictureBox2.Height = PictureBox2.Height * (1 + every_w)
        PictureBox2.Image = img11
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim img11 As Image
        img11 = PictureBox2.Image
        Dim every_w As Double = 0.01
        PictureBox2.Width = PictureBox2.Width * (1 - every_w)
        PictureBox2.Height = PictureBox2.Height * (1 - every_w)
        PictureBox2.Image = img11
    End Sub

    ''' <summary>
    ''' Discards unsaved drags, resizes and image choices by reloading the values last stored in
    ''' FormDYP.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        initTypeset()
    End Sub

    Private Sub PictureBox1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.DoubleClick
        ' SelectWin tells OpenFileDialog1_FileOk which target the chosen file replaces.
        Me.SelectWin = 2
        OpenFileDialog1.ShowDialog()

    End Sub
    ''' <summary>
    ''' 1 is the background, 2 the logo and 3 the photo. It is set just before each ShowDialog call.
    ''' </summary>
    Private SelectWin As Integer

    ''' <summary>
    ''' FileOk is raised only when the user confirms a file, so cancelling changes nothing. The
    ''' background is loaded with Image.FromFile, while the logo and photo are loaded by the
    ''' PictureBox from ImageLocation. Each branch records the path for saving and for later
    ''' reloads.
    ''' </summary>
    Private Sub OpenFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        Select Case Me.SelectWin
            Case 1
                Me.Panel1.BackgroundImage = Image.FromFile(OpenFileDialog1.FileName)
                Me.lsBg = OpenFileDialog1.FileName
            Case 2
                PictureBox1.ImageLocation = OpenFileDialog1.FileName
                lslogo = OpenFileDialog1.FileName
            Case 3
                PictureBox2.ImageLocation = OpenFileDialog1.FileName
                lspropic = OpenFileDialog1.FileName
        End Select
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Me.SelectWin = 1
        OpenFileDialog1.ShowDialog()
    End Sub

    Private Sub PictureBox2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox2.DoubleClick
        Me.SelectWin = 3
        OpenFileDialog1.ShowDialog()
    End Sub
    ''' <summary>
    ''' These are the pending image paths. They are set by initTypeset and FileOk, and read by
    ''' Button5, CheckBox1 and Button8.
    ''' </summary>
    Private lsBg, lslogo, lspropic As String
    ''' <summary>
    ''' The two arrays declared with upper bound 16 each hold 17 entries and are paired by index:
    ''' name i is written with value i. A new setting must be added at the same index in both
    ''' arrays.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        FormDYP.BorderImgPath = lsBg

        FormDYP.py_x = Me.PictureBox2.Location.X
        FormDYP.py_y = Me.PictureBox2.Location.Y
        FormDYP.FatherBmp = lspropic
        ' The lowercased Boolean text gives "true" or "false", which matches the string tests in
        ' initTypeset.
        FormDYP.boolcut = LCase(CheckBox1.Checked.ToString)
        FormDYP.limtWidth = Me.PictureBox2.Width
        FormDYP.limtHeight = Me.PictureBox2.Height

        FormDYP.boolpicmark = LCase(CheckBox3.Checked.ToString)
        FormDYP.ImgPath = lslogo
        FormDYP.pic_x = Me.PictureBox1.Location.X
        FormDYP.pic_y = Me.PictureBox1.Location.Y
        FormDYP.pic_Lwidth = Me.PictureBox1.Width
        FormDYP.pic_Lheight = Me.PictureBox1.Height


        FormDYP.booltextmark = LCase(CheckBox2.Checked.ToString)
        FormDYP.text_x = Me.Label1.Location.X
        FormDYP.text_y = Me.Label1.Location.Y
        ' This writes the "family|size|style" format that initTypeset splits, for example
        ' "Arial|12|Bold".
        FormDYP.TextFont = Me.FontDialog1.Font.FontFamily.Name & "|" & Me.FontDialog1.Font.Size.ToString & "|" & Me.FontDialog1.Font.Style.ToString()
        seForm.TextBox1.Font = FontDialog1.Font
        Dim BoltagName(16) As String

        BoltagName(0) = "BorderImgPath"
        BoltagName(1) = "py_x"
        BoltagName(2) = "py_y"
        BoltagName(3) = "FatherBmp"
        BoltagName(4) = "boolcut"
        BoltagName(5) = "limtWidth"
        BoltagName(6) = "limtHeight"
        BoltagName(7) = "boolpicmark"
        BoltagName(8) = "ImgPath"
        BoltagName(9) = "pic_x"
        BoltagName(10) = "pic_y"
        BoltagName(11) = "pic_Lwidth"
        BoltagName(12) = "pic_Lheight"
        BoltagName(13) = "booltextmark"
        BoltagName(14) = "text_x"
        BoltagName(15) = "text_y"
        BoltagName(16) = "TextFont"
        Dim toupValue(16) As String

        toupValue(0) = FormDYP.BorderImgPath
        toupValue(1) = FormDYP.py_x.ToString
        toupValue(2) = FormDYP.py_y.ToString
        toupValue(3) = FormDYP.FatherBmp
        toupValue(4) = FormDYP.boolcut
        toupValue(5) = FormDYP.limtWidth.ToString
        toupValue(6) = FormDYP.limtHeight.ToString
        toupValue(7) = FormDYP.boolpicmark
        toupValue(8) = FormDYP.ImgPath
        toupValue(9) = FormDYP.pic_x.ToString
        toupValue(10) = FormDYP.pic_y.ToString
        toupValue(11) = FormDYP.pic_Lwidth.ToString
        toupValue(12) = FormDYP.pic_Lheight.ToString
        toupValue(13) = FormDYP.booltextmark
        toupValue(14) = FormDYP.text_x.ToString
        toupValue(15) = FormDYP.text_y.ToString
        toupValue(16) = FormDYP.TextFont

        ' The form is hidden rather than closed, so this instance and its controls keep their
        ' state for the next time it is shown.
        FormDYP.caiji.modifXML(FormDYP.pathstr, "Config", BoltagName, toupValue)
        Me.Hide()

    End Sub

    ''' <summary>
    ''' The photo is reloaded from lspropic each time. When checked, it is forced to a fixed 700x467
    ''' box and stretched. When unchecked, the box takes the image's own pixel size with Zoom. This
    ''' differs from initTypeset, which uses the saved size in both modes.
    ''' </summary>
    Private Sub CheckBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.Click
        Dim img As Image = Image.FromFile(lspropic)
        Dim oldPic As Image = PictureBox2.Image
        If CheckBox1.Checked Then
            PictureBox2.Size = New Drawing.Size(700, 467)
            PictureBox2.SizeMode = PictureBoxSizeMode.StretchImage
            PictureBox2.Image = img
        Else
            PictureBox2.Size = img.Size
            PictureBox2.SizeMode = PictureBoxSizeMode.Zoom
            PictureBox2.Image = img
        End If
        If oldPic IsNot Nothing Then oldPic.Dispose()
    End Sub

    ''' <summary>
    ''' This only shows or hides the label. Its checked state is what Button5 saves as booltextmark.
    ''' </summary>
    Private Sub CheckBox2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.Click
        If Me.CheckBox2.Checked Then
            Label1.Visible = True
        Else
            Label1.Visible = False
        End If
    End Sub

    Private Sub CheckBox3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox3.Click
        If Me.CheckBox3.Checked Then
            PictureBox1.Visible = True
        Else
            PictureBox1.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Toggles the logo between the size stored in FormDYP and the file's pixel size, reloading a
    ''' fresh copy from lslogo each time. The stored size is the last saved one, not the current
    ''' unsaved box.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Dim LSimg As Image = Image.FromFile(lslogo)
        Dim oldLogo As Image = PictureBox1.Image
        If Me.Button8.Text = "记忆大小" Then
            PictureBox1.Size = New Drawing.Size(FormDYP.pic_Lwidth, FormDYP.pic_Lheight)
            PictureBox1.Image = LSimg
            Button8.Text = "原始大小"
        Else
            PictureBox1.Size = LSimg.Size
            PictureBox1.Image = LSimg
            Button8.Text = "记忆大小"
        End If
        If oldLogo IsNot Nothing Then oldLogo.Dispose()

    End Sub

    ''' <summary>
    ''' The dialog result is not checked. On cancel, FontDialog1.Font keeps its previous value, so
    ''' the label simply gets that font again. Button5 saves FontDialog1.Font, not Label1.Font.
    ''' </summary>
    Private Sub Label1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label1.DoubleClick
        FontDialog1.ShowDialog()
        Label1.Font = FontDialog1.Font
    End Sub
End Class
