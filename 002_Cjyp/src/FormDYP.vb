' Runs a Windows Forms tool that lists suppliers from a remote OleDb database, loads a supplier's
' album index page and downloads the ticked albums' images into local folders, optionally renaming
' them in groups and drawing a watermark or frame on each. Load reads settings from config.xml in
' the working directory, gated by an "open" flag fetched from a remote configuration file, then
' fills the shared dataset1 with the link and class tables that the category, search and listing
' handlers draw from. Choosing a supplier puts its address in TextBox1 and calls GetAlbumquick,
' which fills the q arrays, lsarr and lspicbox. Button2_Click then downloads from that state, so
' init must clear it whenever another list is drawn. A local Access file, created by CreatMdb on
' first run, holds favourite suppliers through one shared ADODB connection and recordset.
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Net
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Imports Microsoft.Win32
Public Class FormDYP
    ''' <summary>
    ''' Single collector used for every page fetch, parse, config read and image edit in this form.
    ''' Field initializers run in textual order, so it must stay above sqlopen and consqlstring,
    ''' which call it while the form is being constructed.
    ''' </summary>
    Public caiji As New YupooCrawler.AlbumCollector
    ''' <summary>
    ''' Read once when the form is constructed, before Load runs. Load and Button1_Click compare it
    ''' with "true"; Load also has its own messages for "false" and "error" and shows any other
    ''' value as it is.
    ''' </summary>
    Dim sqlopen As String = caiji.ReaderSxml("http://www.album-tool.example/config.xml", "open")
    Dim sqlip As String
    Dim consqlstring As String = caiji.ConnStr
    Dim connsql As New OleDb.OleDbConnection  '数据库连接
    ''' <summary>
    ''' Column ordinals matter: the handlers read Item(1) siteName, Item(2) hostName, Item(3)
    ''' linkQQ, Item(6) classid and Item(7) youpai by position, so reordering this select list
    ''' shifts every one of them.
    ''' </summary>
    Dim adapter1 As New System.Data.OleDb.OleDbDataAdapter("select id,siteName,hostName,linkQQ,duli,Isfixed,classid,youpai from link where delyn=1 and IsVerify=1 and show=1 order by Isfixed desc,id desc", connsql)
    Dim dataset1 As New DataSet()
    ''' <summary>
    ''' Only the first ten classes by classorder are loaded; Load uses Item(0) as each category
    ''' link's Tag and Item(1) as its text.
    ''' </summary>
    Dim adapter2 As New OleDb.OleDbDataAdapter("select top 10 * from class order by classorder asc", connsql)
    ''' <summary>
    ''' Same ordinals as adapter1 except that Item(7) is shoulu_text, the text GetQuickProduct
    ''' searches; it is filled into the searchlink table on first use, not by Load.
    ''' </summary>
    Dim adapter3 As New System.Data.OleDb.OleDbDataAdapter("select id,siteName,hostName,linkQQ,duli,Isfixed,classid,shoulu_text from link where delyn=1 and IsVerify=1 and youpai=1 and show=1 order by Isfixed desc,id desc", connsql)
    ''' <summary>
    ''' Set by the first GetQuickProduct call so the searchlink table is filled once per form; later
    ''' searches run against the cached rows.
    ''' </summary>
    Dim searchlinkloaded As Boolean = False
    ''' <summary>
    ''' Settings read from config.xml by Load. They are kept as strings and the handlers compare
    ''' them with the literal "true", so a missing or differently spelled value counts as off.
    ''' </summary>
    Public ad, opensnimgname, viewinie As String
    Public creatfile, creatalbumfile, openondown, openquicksearch As String
    Public WaterMarkOpen, Transparentvalue, TextMark, TextFont, TextColor, TextStr As String
    Public ImgMark, ImgPath, TYwidth, BorderOpen, BorderImgPath As String
    Public SaveQuality, py_x, py_y, FatherBmp, boolcut As String
    Public limtWidth, limtHeight, boolpicmark, pic_x, pic_y, pic_Lwidth, pic_Lheight, booltextmark, textmarksn, text_x, text_y As String
    ''' <summary>
    ''' Whether GetFileToMark crops to the TYwidth width; Load sets it from the TYwidthOpen setting.
    ''' </summary>
    Public cutbool As Boolean
#Region ""
    ''' <summary>
    ''' Clicking the bare form closes the embedded album browser, sending it back to its home page
    ''' first, as init and ToolStripButton4 also do.
    ''' </summary>
    Private Sub FormDYP_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        If Panel2.Visible = True Then
            WebBrowser2.GoHome()
            Panel2.Hide()
        End If
    End Sub
    ''' <summary>
    ''' Order matters: the save folder and the local Access file are prepared first, then every
    ''' setting is read, and only then is the remote database opened, because the connection string
    ''' needs the sqlip setting.
    ''' </summary>
    Private Sub FormDYP_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        If sqlopen = "true" Then
            ' A config file that exists but has an empty savepath is rewritten with the default
            ' path, the same as a missing file; downpath then keeps its initial default value.
            If IO.File.Exists(pathstr) = True Then
                Dim lsdowndir As String = caiji.GetreadonlyXMl(pathstr, "savepath")
                If Not lsdowndir = "" Then
                    downpath = lsdowndir
                    ' The default folder is not created here when config names it. Button2_Click
                    ' still works then, because Directory.CreateDirectory builds every missing
                    ' parent of the album folder before images are written.
                    If downpath <> defaultpath Then
                        If IO.Directory.Exists(downpath) = False Then
                            IO.Directory.CreateDirectory(downpath)
                        End If
                    End If
                Else
                    caiji.createXML(pathstr, defaultpath)
                    IO.Directory.CreateDirectory(defaultpath)
                End If
            Else
                caiji.createXML(pathstr, defaultpath)
                IO.Directory.CreateDirectory(defaultpath)
            End If
            ' Favourites live in this Access file; CreatMdb builds it with the merchant table that
            ' addtoaccess, subtoaccess and showaccess use.
            If IO.File.Exists(mdbpath) = False Then
                CreatMdb(mdbpath)
            End If
            savepath.Text = "[打开] " & downpath
            ad = caiji.GetreadonlyXMl(pathstr, "ad")
            opensnimgname = caiji.GetreadonlyXMl(pathstr, "opensnimgname")
            viewinie = caiji.GetreadonlyXMl(pathstr, "viewinie")
            creatfile = caiji.GetreadonlyXMl(pathstr, "creatfile")
            creatalbumfile = caiji.GetreadonlyXMl(pathstr, "creatalbumfile")
            openondown = caiji.GetreadonlyXMl(pathstr, "openondown")
            openquicksearch = caiji.GetreadonlyXMl(pathstr, "openquicksearch")
            sqlip = caiji.GetreadonlyXMl(pathstr, "sqlip")
            WaterMarkOpen = caiji.GetreadonlyXMl(pathstr, "WaterMarkOpen")
            Transparentvalue = caiji.GetreadonlyXMl(pathstr, "Transparent")
            ' Lower-cased so that "True" or "TRUE" in config.xml still matches the "true" tests in
            ' Button2_Click; the flags read without LCase must be written in lower case to count.
            TextMark = LCase(caiji.GetreadonlyXMl(pathstr, "TextMark"))
            TextFont = caiji.GetreadonlyXMl(pathstr, "TextFont")
            TextColor = caiji.GetreadonlyXMl(pathstr, "TextColor")
            TextStr = caiji.GetreadonlyXMl(pathstr, "TextStr")
            ImgMark = LCase(caiji.GetreadonlyXMl(pathstr, "ImgMark"))
            ImgPath = caiji.GetreadonlyXMl(pathstr, "ImgPath")
            If caiji.GetreadonlyXMl(pathstr, "TYwidthOpen") = "true" Then
                cutbool = True
            Else
                cutbool = False
            End If
            TYwidth = caiji.GetreadonlyXMl(pathstr, "TYwidth")
            SaveQuality = caiji.GetreadonlyXMl(pathstr, "SaveQuality")
            BorderOpen = caiji.GetreadonlyXMl(pathstr, "BorderOpen")
            BorderImgPath = caiji.GetreadonlyXMl(pathstr, "BorderImgPath")
            ' CInt converts and the result is stored back as text, so "12.6" becomes "13" and
            ' "12.5" becomes "12" (round half to even). An empty or non-numeric value throws here,
            ' outside any Try, and ends Load.
            py_x = CInt(caiji.GetreadonlyXMl(pathstr, "py_x"))
            py_y = CInt(caiji.GetreadonlyXMl(pathstr, "py_y"))
            FatherBmp = caiji.GetreadonlyXMl(pathstr, "FatherBmp")
            boolcut = caiji.GetreadonlyXMl(pathstr, "boolcut")

            limtWidth = CInt(caiji.GetreadonlyXMl(pathstr, "limtWidth"))
            limtHeight = CInt(caiji.GetreadonlyXMl(pathstr, "limtHeight"))
            boolpicmark = LCase(caiji.GetreadonlyXMl(pathstr, "boolpicmark"))
            pic_x = CInt(caiji.GetreadonlyXMl(pathstr, "pic_x"))
            pic_y = CInt(caiji.GetreadonlyXMl(pathstr, "pic_y"))
            pic_Lwidth = CInt(caiji.GetreadonlyXMl(pathstr, "pic_Lwidth"))
            pic_Lheight = CInt(caiji.GetreadonlyXMl(pathstr, "pic_Lheight"))
            booltextmark = caiji.GetreadonlyXMl(pathstr, "booltextmark")
            textmarksn = LCase(caiji.GetreadonlyXMl(pathstr, "textmark"))
            text_x = CInt(caiji.GetreadonlyXMl(pathstr, "text_x"))
            text_y = CInt(caiji.GetreadonlyXMl(pathstr, "text_y"))

            ' The ad browser takes the extra height: the window is 562 pixels tall with it and 485
            ' without.
            If ad = "true" Then
                Me.Size = New System.Drawing.Size(685, 562)
                WebBrowser1.Visible = True
                WebBrowser1.Navigate("http://www.ad-server.example/images/ad.html")
            Else
                WebBrowser1.Visible = False
                Me.Size = New System.Drawing.Size(685, 485)
            End If
            If opensnimgname = "true" Then
                setdimname.Checked = True
            Else
                setdimname.Checked = False
            End If
            ' Example: a connection string containing "Data Source=[@sqlip@]" with sqlip "dbhost"
            ' becomes "Data Source=dbhost".
            connsql.ConnectionString = Replace(consqlstring, "[@sqlip@]", sqlip)

            '----------安装数据库
            Try
                ' Both fills share one open connection. Clearing dataset1 first keeps the link and
                ' class tables from collecting duplicate rows.
                connsql.Open()
                dataset1.Clear()
                adapter1.Fill(dataset1, "link")
                adapter2.Fill(dataset1, "class")
                connsql.Close()
                Dim i, j As Integer
                i = 0
                j = 0
                ' The "全部" link always comes first at x = 5 and is wired to catclickall; the class
                ' links follow it and go to catclick.
                Dim allLink As New LinkLabel
                allLink.Text = "全部"
                allLink.Tag = 0
                allLink.TextAlign = ContentAlignment.MiddleCenter
                allLink.Location = New Point(55 * i + 5, 66)
                allLink.Size = New Size(29, 12)
                allLink.LinkColor = Color.Green
                allLink.Visible = True
                Me.Controls.Add(allLink)
                AddHandler allLink.Click, AddressOf catclickall
                i += 1
                Dim currno As Integer '行地址
                For currno = 0 To dataset1.Tables("class").Rows.Count - 1
                    Dim catLink As New LinkLabel
                    catLink.Text = dataset1.Tables("class").Rows(currno).Item(1)
                    catLink.Tag = dataset1.Tables("class").Rows(currno).Item(0)
                    catLink.TextAlign = ContentAlignment.MiddleCenter
                    ' Category links are 55 pixels apart, shifted 26 to the left of their slot:
                    ' with i = 1 the first class sits at x = 34, the second at 89 and the third at
                    ' 144.
                    catLink.Location = New Point(55 * i + 5 - 26, 66)
                    catLink.Size = New Size(53, 12)
                    catLink.LinkColor = Color.Green
                    catLink.Visible = True
                    Me.Controls.Add(catLink)
                    AddHandler catLink.Click, AddressOf catclick
                    i += 1
                Next
            Catch ex As Exception
                MsgBox("链接异常[获取商家功能]错误，修复完毕")
                realset("sqlip", caiji.ReaderSxml("http://www.album-tool.example/config.xml", "ip"))
            End Try
            ''----------安装数据库
            '---------获取所有的
            Panel4all.Location = New Point(5, 84)
            ' Panel4all and WebBrowser3 cover the same 667 x 337 area at (5, 84), as Panel1 does;
            ' init and the radio handlers show one and hide the others.
            Panel4all.Size = New Size(667, 337)
            Panel4all.Hide()
            '---------获取所有的
            '-------搜网页
            WebBrowser3.Location = New Point(5, 84)
            WebBrowser3.Size = New Size(667, 337)
            WebBrowser3.Hide()
            '-------搜网页
            Label2.Hide()
            Panel2.Size = New Size(677, 373)
            WebBrowser2.Size = New Size(674, 348)
        ElseIf sqlopen = "false" Then
            MsgBox("服务器正在维护")
        ElseIf sqlopen = "error" Then
            MsgBox("链接服务器出错")
        Else
            MsgBox(sqlopen)
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Writes one key under the Config element of config.xml. Only the saved file changes, so the
    ''' matching field in this form keeps its old value until the next Load.
    ''' </summary>
    Public Sub realset(ByVal keyname As String, ByVal keyvalue As String)
        caiji.editone(pathstr, "Config", keyname, keyvalue)
    End Sub
#Region ""
    ''' <summary>
    ''' One ADODB connection and recordset are shared by addtoaccess, subtoaccess and showaccess.
    ''' Each opens and closes them within a single call, so these methods must not be nested.
    ''' </summary>
    Dim Sql As String
    Dim conn As New ADODB.Connection
    Dim rs As New ADODB.Recordset
#End Region
    ''' <summary>
    ''' Draws the suppliers of one category into Panel1, seven per row, each an add icon followed by
    ''' a name link. The icon's Tag is "siteName|hostName|linkQQ", read by addclick and
    ''' WhoShowHover; the link's Tag is the host, used by whoclick.
    ''' </summary>
    Private Sub catclick(ByVal sender As Object, ByVal e As System.EventArgs) '分类点击事件
        Call init()
        Dim link As LinkLabel
        link = CType(sender, LinkLabel)
        Dim catid As String
        catid = link.Tag.ToString
        Dim i, j, k As Integer
        i = 0
        j = 0
        k = 0
        '==============
        If catid = "0" Then
            For x As Integer = 0 To dataset1.Tables("link").Rows.Count - 1
                ' A new row starts each time i reaches a multiple of 7. Example: the eighth
                ' supplier has i = 7, so j becomes 2 and k 0, giving the icon (5, 23) and the name
                ' (18, 23); the ninth sits at (98, 23).
                If i Mod 7 = 0 Then
                    j = j + 1
                    k = 0
                End If
                Dim i9 As New PictureBox
                i9.Visible = True
                i9.ImageLocation = "data/add.png"
                i9.Tag = dataset1.Tables("link").Rows(x).Item(1) & "|" & dataset1.Tables("link").Rows(x).Item(2) & "|" & dataset1.Tables("link").Rows(x).Item(3)
                i9.Location = New Point(93 * k + 5, (j - 1) * 18 + 5)
                i9.Size = New System.Drawing.Size(12, 12)
                Panel1.Controls.Add(i9)
                AddHandler i9.Click, AddressOf addclick
                AddHandler i9.MouseHover, AddressOf WhoShowHover
                AddHandler i9.MouseLeave, AddressOf WhoShowLeave

                Dim lb As New LinkLabel
                lb.Text = dataset1.Tables("link").Rows(x).Item(1)
                lb.Tag = dataset1.Tables("link").Rows(x).Item(2)
                lb.TextAlign = ContentAlignment.MiddleLeft
                lb.Location = New Point(93 * k + 18, (j - 1) * 18 + 5)
                lb.Size = New System.Drawing.Size(65, 12)
                lb.LinkBehavior = Windows.Forms.LinkBehavior.HoverUnderline
                ' Item(7) is the youpai column: suppliers with 1 are drawn green, the rest black.
                If dataset1.Tables("link").Rows(x).Item(7) = 1 Then
                    lb.LinkColor = Color.Green
                Else
                    lb.LinkColor = Color.Black
                End If
                lb.Visible = True
                Panel1.Controls.Add(lb)
                AddHandler lb.Click, AddressOf whoclick
                i = i + 1
                k = k + 1
            Next
            If i = 0 Then
                MsgBox("对不起还没有添加链接")
            End If
        Else
            For x As Integer = 0 To dataset1.Tables("link").Rows.Count - 1
                If caiji.checkin(dataset1.Tables("link").Rows(x).Item(6).ToString, catid) Then
                    If i Mod 7 = 0 Then
                        j = j + 1
                        k = 0
                    End If
                    Dim i9 As New PictureBox
                    i9.Visible = True
                    i9.ImageLocation = "data/add.png"
                    i9.Tag = dataset1.Tables("link").Rows(x).Item(1) & "|" & dataset1.Tables("link").Rows(x).Item(2) & "|" & dataset1.Tables("link").Rows(x).Item(3)
                    i9.Location = New Point(93 * k + 5, (j - 1) * 18 + 5)
                    i9.Size = New System.Drawing.Size(12, 12)
                    Panel1.Controls.Add(i9)

                    AddHandler i9.Click, AddressOf addclick
                    AddHandler i9.MouseHover, AddressOf WhoShowHover
                    AddHandler i9.MouseLeave, AddressOf WhoShowLeave

                    Dim lb As New LinkLabel
                    lb.Text = dataset1.Tables("link").Rows(x).Item(1)
                    lb.Tag = dataset1.Tables("link").Rows(x).Item(2)
                    lb.TextAlign = ContentAlignment.MiddleLeft
                    lb.Location = New Point(93 * k + 18, (j - 1) * 18 + 5)
                    lb.Size = New System.Drawing.Size(65, 12)
                    lb.LinkBehavior = Windows.Forms.LinkBehavior.HoverUnderline
                    If dataset1.Tables("link").Rows(x).Item(7) = 1 Then
                        lb.LinkColor = Color.Green
                    Else
                        lb.LinkColor = Color.Black
                    End If
                    lb.Visible = True
                    Panel1.Controls.Add(lb)
                    AddHandler lb.Click, AddressOf whoclick
                    i = i + 1
                    k = k + 1
                End If
            Next
            If i = 0 Then
                MsgBox("对不起还没有添加链接" & catid)
            End If
        End If
        '==============
    End Sub
    ''' <summary>
    ''' Builds the full supplier grid in Panel4all only once. showallshop then stays True, so later
    ''' clicks just show and focus the panel with its controls still in place; init hides Panel4all
    ''' but never clears it, which is what keeps the grid.
    ''' </summary>
    Private Sub catclickall(ByVal sender As Object, ByVal e As System.EventArgs) '获取所有的事件 
        Call init()
        ' Shown right after init, which hides it, so the panel reappears on every click even when
        ' the grid is not rebuilt.
        Panel4all.Show()
        If showallshop = False Then
            Panel4all.Show()
            Dim i, j, k As Integer
            i = 0
            j = 0
            k = 0
            '==============
            For x As Integer = 0 To dataset1.Tables("link").Rows.Count - 1
                If i Mod 7 = 0 Then
                    j = j + 1
                    k = 0
                End If
                Dim i9 As New PictureBox
                i9.Visible = True
                i9.ImageLocation = "data/add.png"
                i9.Tag = dataset1.Tables("link").Rows(x).Item(1) & "|" & dataset1.Tables("link").Rows(x).Item(2) & "|" & dataset1.Tables("link").Rows(x).Item(3)
                i9.Location = New Point(93 * k + 5, (j - 1) * 18 + 5)
                i9.Size = New System.Drawing.Size(12, 12)
                Panel4all.Controls.Add(i9)

                AddHandler i9.Click, AddressOf addclick
                AddHandler i9.MouseHover, AddressOf WhoShowHover
                AddHandler i9.MouseLeave, AddressOf WhoShowLeave

                Dim lb As New LinkLabel
                lb.Text = dataset1.Tables("link").Rows(x).Item(1)
                lb.Tag = dataset1.Tables("link").Rows(x).Item(2)
                lb.TextAlign = ContentAlignment.MiddleLeft
                lb.Location = New Point(93 * k + 18, (j - 1) * 18 + 5)
                lb.Size = New System.Drawing.Size(65, 12)
                lb.LinkBehavior = Windows.Forms.LinkBehavior.HoverUnderline
                If dataset1.Tables("link").Rows(x).Item(7) = 1 Then
                    lb.LinkColor = Color.Green
                Else
                    lb.LinkColor = Color.Black
                End If
                lb.Visible = True
                Panel4all.Controls.Add(lb)
                AddHandler lb.Click, AddressOf whoclick
                i = i + 1
                k = k + 1
            Next
            If i = 0 Then
                MsgBox("对不起还没有添加链接")
            End If
            '==============
            showallshop = True
        End If
        Panel4all.Focus()
    End Sub
    ''' <summary>
    ''' Fills the detail strip with the hovered supplier's name, address and contact from the icon's
    ''' Tag. The Tag must split into at least three parts on "|"; showaccess tags carry a fourth,
    ''' merchantid, which is ignored here. Clearing first keeps repeated hovers from stacking
    ''' controls.
    ''' </summary>
    Private Sub WhoShowHover(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim pic As PictureBox = CType(sender, PictureBox)
        Dim picarr() As String = pic.Tag.ToString.Split("|")
        Panel3showdetail.Controls.Clear()
        Panel3showdetail.Width = 668
        Panel3showdetail.Show()
        Dim i1 As New LinkLabel
        i1.Text = picarr(0)
        i1.Tag = picarr(1)
        i1.TextAlign = ContentAlignment.MiddleLeft
        i1.Location = New Point(5, 3)
        i1.Size = New System.Drawing.Size(65, 12)
        i1.LinkBehavior = Windows.Forms.LinkBehavior.NeverUnderline
        i1.LinkColor = Color.Green
        i1.Visible = True
        Panel3showdetail.Controls.Add(i1)
        Dim i2 As New LinkLabel
        i2.Text = picarr(1)
        i2.Tag = picarr(1)
        i2.TextAlign = ContentAlignment.MiddleLeft
        i2.Location = New Point(75, 3)
        i2.Size = New System.Drawing.Size(300, 12)
        i2.LinkBehavior = Windows.Forms.LinkBehavior.NeverUnderline
        i2.LinkColor = Color.Black
        i2.Visible = True
        Panel3showdetail.Controls.Add(i2)
        ' Only the address and the contact label react to clicks: the address opens through
        ' urlclick and the contact text is copied by copyqqclick.
        AddHandler i2.Click, AddressOf urlclick
        Dim i3 As New Label
        i3.Text = "QQ:" & picarr(2)
        i3.Tag = picarr(2)
        i3.TextAlign = ContentAlignment.MiddleLeft
        i3.Location = New Point(380, 3)
        i3.Size = New System.Drawing.Size(270, 12)
        i3.Visible = True
        Panel3showdetail.Controls.Add(i3)
        AddHandler i3.Click, AddressOf copyqqclick

    End Sub
    ''' <summary>
    ''' Clears and hides the strip again as the pointer leaves the icon.
    ''' </summary>
    Private Sub WhoShowLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        Panel3showdetail.Controls.Clear()
        Panel3showdetail.Hide()
    End Sub
    ''' <summary>
    ''' Loads the clicked supplier's album list. geturlstate False makes GetAlbumquick take
    ''' sqlhometitle, the cleaned link text, as the supplier title instead of parsing it from the
    ''' fetched page.
    ''' </summary>
    Private Sub whoclick(ByVal sender As Object, ByVal e As System.EventArgs) '商家名称 
        Dim lb As LinkLabel
        lb = CType(sender, LinkLabel)
        TextBox1.Text = lb.Tag.ToString
        sqlhometitle = caiji.SanitizeFileName(lb.Text)
        geturlstate = False
        Call GetAlbumquick()
        Panel1.Focus()
    End Sub
    ''' <summary>
    ''' The icon Tag "siteName|hostName|linkQQ" is passed on unchanged; addtoaccess splits and
    ''' checks it.
    ''' </summary>
    Private Sub addclick(ByVal sender As Object, ByVal e As System.EventArgs) '添加
        Dim pic As PictureBox
        pic = CType(sender, PictureBox)
        addtoaccess(pic.Tag.ToString)
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        FolderBrowserDialog1.ShowDialog()
        If Not String.IsNullOrEmpty(FolderBrowserDialog1.SelectedPath) Then
            ' A length of 3 is a drive root such as "C:\", which already ends in a backslash.
            ' Every other folder gets a "/" added, because file and folder names are later appended
            ' to downpath directly.
            If FolderBrowserDialog1.SelectedPath.Length = 3 Then
                downpath = FolderBrowserDialog1.SelectedPath
            Else
                downpath = FolderBrowserDialog1.SelectedPath & "/"
            End If
            ' Saved as savepath so Load restores it on the next start; savepath.Text shows the
            ' path, and clicking it opens the folder.
            caiji.editone(pathstr, "Config", "savepath", downpath)
            savepath.Text = "[打开] " & downpath
        End If
    End Sub
#Region ""
    ''' <summary>
    ''' These working-directory paths are fixed when the form is constructed, so a later change of
    ''' the current directory does not move them. defaultpath ends in "/" because folder and file
    ''' names are appended to it directly.
    ''' </summary>
    Dim defaultpath As String = System.IO.Directory.GetCurrentDirectory & "/downalbum/"
    Dim mdbpath As String = System.IO.Directory.GetCurrentDirectory & "\data\bbsgood_speed.mdb" '根目录下的mdb
    Public pathstr As String = System.IO.Directory.GetCurrentDirectory & "\config.xml"
    ''' <summary>
    ''' Must stay below defaultpath: initializers run in textual order, and above it downpath would
    ''' copy Nothing.
    ''' </summary>
    Dim downpath As String = defaultpath
    ''' <summary>
    ''' Set once catclickall has built Panel4all; nothing in this form sets it back.
    ''' </summary>
    Dim showallshop As Boolean = False
#End Region
#Region ""
    ''' <summary>
    ''' Resets everything tied to the list on screen before another list is drawn: the album arrays,
    ''' the checkbox and thumbnail arrays, the download marks in downokidstr and the controls in
    ''' Panel1. Button2_Click indexes these by album number, so stale values would mark or download
    ''' albums from the previous list.
    ''' </summary>
    Public Sub init() '初始化
        lsarr = Nothing
        seForm.Hide()
        CheckBox1.Checked = False

        qimgstr = Nothing : qlinkstr = Nothing : qimgnumstr = Nothing : qtitlestr = Nothing
        SelectNum = Nothing : SelectName = Nothing : downokidstr = Nothing
        hometitle = Nothing : lspicbox = Nothing : numcheckbox = 0
        allurl = Nothing : homeurl = Nothing
        Panel1.Show() : WebBrowser3.Hide()
        ' RadioButton3's handler runs only when this changes the selection, and it also shows
        ' Panel4all; the Panel4all.Hide at the end of init must therefore come after this line.
        RadioButton3.Checked = True
        Panel1.Controls.Clear()
        If Panel2.Visible = True Then
            WebBrowser2.GoHome()
            Panel2.Hide()
        End If
        Button2.Visible = False
        Label4.Visible = False

        Label6.Text = "..."
        Panel4all.Hide()
    End Sub
    ''' <summary>
    ''' Dispatches on the search mode. The two web searches put TextBox1's text into the query
    ''' string and lock the box and button until webBrowser3_DocumentCompleted unlocks them; album
    ''' mode sets geturlstate True so the title is parsed from the fetched page.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If sqlopen = "true" Then
            If RadioButton1.Checked = True Then
                If Not TextBox1.Text = "" Then
                    Button1.Enabled = False : TextBox1.Enabled = False
                    WebBrowser3.Navigate("http://www.album-tool.example/searchsoft.html?keyword=" & TextBox1.Text & "&action=shop&soft=true")
                Else
                    MsgBox("请输入要搜索的店家名称")
                End If
            End If
            If RadioButton2.Checked = True Then
                If Not TextBox1.Text = "" Then
                    Button1.Enabled = False : TextBox1.Enabled = False
                    WebBrowser3.Navigate("http://www.album-tool.example/searchsoft.html?keyword=" & TextBox1.Text & "&action=product&soft=true")
                Else
                    MsgBox("请输入要搜索的商品名称")
                End If
            End If
            If RadioButton3.Checked = True Then
                geturlstate = True : GetAlbumquick()
            End If
            Panel1.Focus()
        Else
            MsgBox("对不起，这个版本已经不能用了")
        End If
    End Sub

    ''' <summary>
    ''' "@"-joined lists built by Button2_Click from the ticked albums' checkbox texts and titles.
    ''' </summary>
    Dim SelectNum, SelectName As String
    ''' <summary>
    ''' Comma list of album indices already downloaded from the current list; init empties it.
    ''' </summary>
    Dim downokidstr As String = Nothing
    ''' <summary>
    ''' Number of albums in the current list, set by GetAlbumquick; it bounds every loop over lsarr
    ''' and qtitlestr.
    ''' </summary>
    Dim numcheckbox As Integer = 0
    ''' <summary>
    ''' suffix is the current file name prefix; Button2_Click replaces it as groups and albums
    ''' change, and setdimname_Click sets or clears it.
    ''' </summary>
    Dim allurl, homeurl, suffix As String '当前链接，主页地址
    ''' <summary>
    ''' Downloads every ticked album. For each one it builds the target folder, gathers the image
    ''' URLs from all album pages, names each image and then either saves the raw bytes or redraws
    ''' the image with a watermark or frame. DownloadFile calls DoEvents, so other handlers can run
    ''' meanwhile; the naming and split controls and this button stay disabled until the end.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        setdimname.Enabled = False
        Label3.Enabled = False : TextBox2.Enabled = False
        Button2.Visible = False
        Label4.Visible = False : Label6.ForeColor = Color.Green
        SelectNum = "" : SelectName = ""
        Dim selectlinks As String = Nothing
        Dim cmd_item As String = "cmd_putong"
        Dim img_cut As Image = Nothing
        Dim newdownids As String = Nothing
        ' Builds three parallel "@"-joined lists from the ticked albums: counts, titles and album
        ' links. Titles have "@" removed so that splitting selectlinks and SelectName on "@" gives
        ' arrays of equal length, with linkarr(j) and namearr(j) naming the same album.
        For i As Integer = 0 To numcheckbox - 1
            If lsarr(i).Checked = True Then
                If SelectNum = "" Then
                    SelectNum = SelectNum & lsarr(i).Text : SelectName = SelectName & Replace(qtitlestr(i), "@", "") : selectlinks = lsarr(i).Tag
                Else
                    SelectNum = SelectNum & "@" & lsarr(i).Text : SelectName = SelectName & "@" & Replace(qtitlestr(i), "@", "") : selectlinks = selectlinks & "@" & lsarr(i).Tag
                End If
                ' newdownids collects only indices not yet in downokidstr, so each thumbnail gets
                ' its download mark once. Example: a first run over albums 0 and 2 leaves
                ' downokidstr as "0,2". A second run over 2 and 3 sets newdownids to "3" and
                ' downokidstr to "0,2,3". init empties downokidstr when a new album list is loaded.
                If Not caiji.checkin(downokidstr, CStr(i)) Then
                    If Not newdownids = "" Then
                        newdownids = newdownids & "," & CStr(i)
                    Else
                        newdownids = CStr(i)
                    End If
                End If
            End If
        Next
        If Not newdownids = "" Then
            If Not downokidstr = "" Then
                downokidstr = downokidstr & "," & newdownids
            Else
                downokidstr = newdownids
            End If
        End If

        ' selectlinks stays empty when no album is ticked.
        If Not selectlinks = "" Then
            Dim linkarr() As String = selectlinks.Split("@")
            Dim namearr() As String = SelectName.Split("@")
            Dim downcount As Integer = 0
            Dim folder As String = ""
            ProgressBar1.Visible = True
            Dim i As Integer = 0
            Dim path As String = ""
            Dim img As Image = Nothing
            Dim textstyle As Font = Nothing
            Dim ep As EncoderParameters = Nothing
            Dim jpegcodec As ImageCodecInfo = Nothing
            Dim frameimg As Image = Nothing
            Dim imgmarkboo As Boolean
            Dim textmarkbool As Boolean
            Dim markcolor As Color
            Dim boolcutbmp, bg_boolm, bg_boolt As Boolean
            Dim bg_width, bg_height As Integer
            Dim imgnums As Integer
            Dim sortup As Integer
            ' Watermark resources are prepared once per click, not per image. TextColor is
            ' "r|g|b", so "255|0|0" gives opaque red; TextFont is "name|size|style", and
            ' seForm.getRmStyle turns the style part into a FontStyle.
            If WaterMarkOpen = "true" Then
                If ImgMark = "true" Then
                    imgmarkboo = True
                Else
                    imgmarkboo = False
                End If
                If TextMark = "true" Then
                    textmarkbool = True
                Else
                    textmarkbool = False
                End If
                Dim textdw() As String = TextColor.Split("|")
                markcolor = Color.FromArgb(255, CInt(textdw(0)), CInt(textdw(1)), CInt(textdw(2)))
                Dim fontarr() As String = TextFont.Split("|")
                textstyle = New Font(fontarr(0), CSng(fontarr(1)), seForm.getRmStyle(fontarr(2)))
                ' The watermark image is loaded whenever watermarks are on, even with image marks
                ' off, so ImgPath must name a readable image file in that case or Image.FromFile
                ' throws.
                img = Image.FromFile(ImgPath)
                ' The JPEG encoder is found by MIME type; every marked image is saved as JPEG at
                ' quality 100, whatever extension its file name keeps.
                Dim codecs() As ImageCodecInfo = ImageCodecInfo.GetImageEncoders()
                ep = New EncoderParameters
                For Each codec As ImageCodecInfo In codecs
                    If codec.MimeType = "image/jpeg" Then
                        jpegcodec = codec
                    End If
                Next
                ep.Param(0) = New EncoderParameter(Encoder.Quality, 100L)
                If BorderOpen = "true" Then
                    cmd_item = "cmd_bordermark"
                    frameimg = Image.FromFile(BorderImgPath)
                    ' With boolcut on the background is a fixed 700 x 467; otherwise it takes
                    ' limtWidth and limtHeight from the settings.
                    If boolcut = "true" Then
                        boolcutbmp = True : bg_width = 700 : bg_height = 467
                    Else
                        boolcutbmp = False : bg_width = CInt(limtWidth) : bg_height = CInt(limtHeight)
                    End If
                    If boolpicmark = "true" Then
                        bg_boolm = True
                    Else
                        bg_boolm = False
                    End If
                    If booltextmark = "true" Then
                        bg_boolt = True
                    Else
                        bg_boolt = False
                    End If
                Else
                    cmd_item = "cmd_wartermark"
                End If
            End If
            Dim titlelist As String = "" : Dim prefixlist As String = "" : Dim countlist As String = ""
            ' TextBox2 sets how images are split into name groups. A single number N above 0 starts
            ' a new name prefix after every N images. A comma list such as "3,5,2" gives the size of
            ' each group in order. Anything else, or an empty box, keeps one prefix per album.
            Dim intext As String = TextBox2.Text
            Dim cmd_num, cmd_text As Boolean
            cmd_num = False : cmd_text = False
            Dim sortarr As String() = Nothing
            ' cmd_num and cmd_text are worked out again for every album because a count mismatch
            ' at the GetArrIntSum check turns cmd_text off for that one album only.
            For j As Integer = i To linkarr.GetUpperBound(0)
                cmd_num = False : cmd_text = False
                If Not intext = "" Then
                    If InStr(intext, ",") > 0 Then
                        If caiji.arrallisnum(intext) Then
                            cmd_text = True
                        End If
                    Else
                        If IsNumeric(intext) AndAlso CInt(intext) > 0 Then
                            imgnums = CInt(intext) : cmd_num = True
                        End If
                    End If
                End If
                Dim imgnum As Integer = 0
                folder = downpath
                ' Commas, both ASCII and full-width, are stripped because titlelist joins titles
                ' with "," and is written to the album's text file, where a comma inside a title
                ' would split it.
                Dim pic_title As String = caiji.GetShowTitle(linkarr(j), homeurl)
                pic_title = pic_title.Replace(",", "").Replace("，", "")
                Dim pic_dir As String = ToFolderName(pic_title)
                titlelist = "" : prefixlist = "" : countlist = ""
                ' The folder layout is downpath/[supplier]/[album], and either level can be
                ' switched off. downpath ends with a separator, so names are appended to it
                ' directly.
                If creatfile = "true" Then '建文件夹
                    folder = folder & ToFolderName(hometitle) & "/" '文件夹路径
                    If creatalbumfile = "true" Then '建相册名文件夹
                        folder = folder & pic_dir
                    End If
                Else
                    If creatalbumfile = "true" Then '建相册名文件夹
                        folder = folder & pic_dir
                    End If
                End If
                If IO.Directory.Exists(folder) = False Then
                    IO.Directory.CreateDirectory(folder)
                End If
                ' The album's further pages are resolved first and all their image markup
                ' gathered, so one regex pass finds every image of the album. Each match's Value
                ' is the full image URL, and its extension group decides the saved file's
                ' extension.
                Dim Partalbumurl As String = caiji.GetOtherPage(linkarr(j), homeurl)
                Dim allimgurl As String = caiji.GetAllImg(Partalbumurl, homeurl)
                Dim regexp As New Regex("http:\/\/photo.yupoo.com\/(.*?)\.(gif|jpg|png|bmp)\b")
                Dim matchcontent As MatchCollection = regexp.Matches(allimgurl)
                ' Only the marked modes scale the bar per album here; in plain mode DownloadFile
                ' rescales it to each file's byte length.
                If WaterMarkOpen = "true" Then '进度条
                    ProgressBar1.Value = 0
                    ProgressBar1.Maximum = matchcontent.Count
                End If '进度条
                ' lg is the album's image count; getok counts completed groups in count mode, and
                ' getarrok indexes sortarr in list mode.
                Dim imgsum As String = "" : Dim lg As Integer = matchcontent.Count : Dim getok As Integer = 0 : Dim getarrok As Integer = 0
                If cmd_text = True Then
                    ' Example: "3,5,2" needs exactly 10 images; with any other count the sum from
                    ' caiji.GetArrIntSum differs from lg and this album falls back to normal
                    ' naming.
                    If caiji.GetArrIntSum(intext) <> lg Then
                        cmd_text = False : MsgBox("拆分总数量跟下载的数量不符，按正常命名")
                    Else
                        sortarr = intext.Split(",")
                        sortup = sortarr.GetUpperBound(0)
                    End If
                End If
                ' With renaming on, prefixlist collects the name prefixes and titlelist the matching
                ' titles, both comma-joined, for the album text file.
                If opensnimgname = "true" Then
                    ' A fresh prefix for each album; with renaming on, prefixlist and titlelist
                    ' start with it and this album's title.
                    suffix = caiji.creatnewname(2, "")
                    prefixlist = suffix & "_"
                    titlelist = pic_title
                End If


                For Each ket As Match In matchcontent
                    '下图
                    imgnum = imgnum + 1
                    Label6.Text = CStr(downcount + 1) & "[" & namearr(j) & "]-下载:" & ket.Value
                    ' Count mode, imgnums = 3 with 7 images: images 1 to 3 take prefix A numbered
                    ' 1 to 3, then prefix B starts and imgnum returns to 0; images 4 to 6 take B
                    ' numbered 1 to 3, then prefix C, and image 7 takes C numbered 1. getok ends
                    ' at 2 and prefixlist reads "A_,B_,C_".
                    If cmd_num = True Then
                        If imgnum Mod imgnums = 0 Then
                            imgsum = caiji.creatnewname(4, suffix & "@" & CStr(imgnum))
                            suffix = caiji.creatnewname(2, "")
                            prefixlist = prefixlist & "," & suffix & "_"
                            titlelist = titlelist & "," & pic_title
                            imgnum = 0
                            getok = getok + 1
                        Else
                            imgsum = caiji.creatnewname(4, suffix & "@" & CStr(imgnum))
                        End If
                    Else
                        ' List mode walks sortarr: with "3,5,2" images 1 to 3 take the first
                        ' prefix, the next five the second and the last two the third. Each
                        ' completed group opens one more prefix, the final group included, which
                        ' is why prefixlist and titlelist lose their last entry after the loop.
                        If cmd_text = True Then
                            If getarrok <= sortup Then
                                If imgnum Mod CInt(sortarr(getarrok)) = 0 Then
                                    imgsum = caiji.creatnewname(4, suffix & "@" & CStr(imgnum))
                                    suffix = caiji.creatnewname(2, "")
                                    prefixlist = prefixlist & "," & suffix & "_"
                                    titlelist = titlelist & "," & pic_title
                                    imgnum = 0
                                    getarrok = getarrok + 1
                                Else
                                    imgsum = caiji.creatnewname(4, suffix & "@" & CStr(imgnum))
                                End If
                            End If
                        Else
                            ' No split: with renaming on every image takes the album's single
                            ' prefix and its running number; with it off each image gets its own
                            ' name from creatnewname(2, "").
                            If opensnimgname = "true" Then
                                imgsum = caiji.creatnewname(4, suffix & "@" & imgnum.ToString)
                            Else
                                imgsum = caiji.creatnewname(2, "")
                            End If
                        End If
                    End If

                    ' caiji.getfilename(ket.Value, 1) supplies the extension, so in plain mode
                    ' each file keeps its source type.
                    path = folder & "/" & imgsum & "." & caiji.getfilename(ket.Value, 1)

                    Select Case cmd_item
                        Case "cmd_putong"
                            DownloadFile(ket.Value, path, ProgressBar1)
                        Case "cmd_wartermark"
                            img_cut = GetFileToMark(ket.Value, img, cutbool, CInt(TYwidth), imgmarkboo, textmarkbool, markcolor, textstyle)
                            img_cut.Save(path, jpegcodec, ep)
                            ProgressBar1.Value += 1
                        Case "cmd_bordermark"
                            ' Each image gets its own clone of the frame template, so the template
                            ' held in frameimg stays the same from one image to the next.
                            Dim img_cut2 As Image = CType(frameimg.Clone, Image)
                            ' The 1-based position in the album goes in as the textstr argument,
                            ' since the bar was reset to 0 for this album; GetBorderMark passes it
                            ' on to caiji.BorderWatermark.
                            img_cut = GetBorderMark(ket.Value, img_cut2, img, boolcutbmp, bg_width, bg_height, bg_boolm, bg_boolt, ProgressBar1.Value + 1, markcolor, textstyle)
                            img_cut.Save(path, jpegcodec, ep)
                            ProgressBar1.Value += 1
                        Case Else
                            DownloadFile(ket.Value, path, ProgressBar1)
                    End Select
                    ' downcount runs across all albums of this click and is the total shown at the
                    ' end.
                    downcount = downcount + 1
                Next
                ' countlist holds the image counts for the text file: one per group when
                ' splitting, or one per album otherwise.
                If opensnimgname = "true" Then
                    If cmd_num = True Then
                        ' In count mode an album whose size is a multiple of imgnums opens an
                        ' unused prefix after its last image: with 6 images and imgnums = 3,
                        ' prefix C is created but never used, so both lists go through CutLastArr;
                        ' with 7 images C holds image 7 and stays.
                        countlist = caiji.getonenumre(getok, imgnums, lg)
                        If lg Mod imgnums = 0 Then
                            prefixlist = caiji.CutLastArr(prefixlist)
                            titlelist = caiji.CutLastArr(titlelist)
                        End If
                    Else
                        If cmd_text = True Then
                            countlist = intext
                            prefixlist = caiji.CutLastArr(prefixlist)
                            titlelist = caiji.CutLastArr(titlelist)
                        Else
                            ' Without a split imgnum is never reset, so it ends equal to the
                            ' album's image count.
                            countlist = imgnum.ToString
                        End If
                    End If
                End If
                regexp = Nothing
                If opensnimgname = "true" Then
                    suffix = caiji.creatnewname(3, "")
                    ' The text file goes beside the images only when there is a supplier folder
                    ' but no album folder: folder is then downpath plus the supplier name and "/",
                    ' and the file is named after the album. Its three lines are the titles, the
                    ' prefixes and the counts.
                    If creatfile = "true" And creatalbumfile = "false" Then
                        Dim savetxtpath As Object = folder & pic_dir & ".txt"
                        caiji.savepath(savetxtpath, titlelist & vbCrLf & prefixlist & vbCrLf & countlist)
                    End If
                End If
            Next
            ' Ticks are cleared so the next click downloads only albums ticked again.
            For j As Integer = 0 To numcheckbox - 1
                lsarr(j).Checked = False
            Next
            Label6.Text = "[" & hometitle & "]，下载完成 总下:" & CStr(downcount) & "张"
            If openondown = "true" Then
                Process.Start(downpath)
            End If
            ' Thumbnails of newly downloaded albums get a small overlay. The PictureBox is added
            ' to Panel1 and then reparented to the thumbnail, so (54, 59) is relative to the 75 x
            ' 75 thumbnail and puts the 21 x 16 mark exactly in its lower right corner.
            If Not newdownids = "" Then
                Dim arroklist() As String = newdownids.Split(",")
                For j As Integer = 0 To arroklist.GetUpperBound(0)
                    lspicbox(CInt(arroklist(j))).BackColor = Color.Transparent
                    Dim pp As New PictureBox
                    Panel1.Controls.Add(pp)
                    pp.Parent = lspicbox(CInt(arroklist(j)))
                    pp.Visible = True
                    pp.ImageLocation = "data/download.png"
                    pp.Location = New Point(54, 59)
                    pp.Size = New System.Drawing.Size(21, 16)
                Next
            End If
        Else
            ' Nothing was ticked: the status label turns red and the controls below are restored
            ' just as after a download.
            Label6.ForeColor = Color.Red
            Label6.Text = "请选择要下载的相册"
        End If
        setdimname.Enabled = True
        TextBox2.Enabled = True : Label3.Enabled = True
        TextBox2.Text = ""
        ProgressBar1.Visible = False
        Button2.Visible = True
        Label4.Visible = True
    End Sub


    ''' <summary>
    ''' Turns a title into a folder name by replacing each character that
    ''' Path.GetInvalidFileNameChars lists with "_", so "a/b:c" becomes "a_b_c". A name of only dots
    ''' and spaces, such as "..", also has its dots replaced and becomes "__", which cannot point to
    ''' a parent folder. Nothing comes back as Nothing, which the concatenations in Button2_Click
    ''' treat as empty.
    ''' </summary>
    Private Function ToFolderName(ByVal name As String) As String
        If name Is Nothing Then Return name
        Dim chars() As Char = name.ToCharArray()
        Dim invalid() As Char = System.IO.Path.GetInvalidFileNameChars()
        For n As Integer = 0 To chars.Length - 1
            If Array.IndexOf(invalid, chars(n)) >= 0 Then chars(n) = "_"c
        Next
        Dim result As String = New String(chars)
        If result <> "" AndAlso result.Trim().Trim("."c) = "" Then result = result.Replace("."c, "_"c)
        Return result
    End Function

    ''' <summary>
    ''' 获得远程图片
    ''' </summary>
    ''' <param name="URL">远程图片的地址</param>
    ''' <param name="cutbool">是否裁剪</param>
    ''' <param name="limtwidthx">限制宽</param>
    Function GetFileToMark(ByVal URL As String, ByVal shuiyin_img As Image, ByVal cutbool As Boolean, ByVal limtwidthx As Integer, ByVal IsImgOpen As Boolean, ByVal IsTextOpen As Boolean, ByVal colorIn As Color, ByVal fontIn As Font)
        Dim img As Image = Nothing : Dim img_cut As Image = Nothing
        Dim request As HttpWebRequest = HttpWebRequest.Create(URL)
        Dim response As HttpWebResponse = request.GetResponse()
        ' Copying into a new Bitmap detaches the image from the response stream, which an image
        ' made by FromStream otherwise keeps using; that copy is what lets the response be closed
        ' on the next line.
        img = New Bitmap(Image.FromStream(response.GetResponseStream()))
        response.Close()
        img_cut = caiji.CYPPWatermark(img, cutbool, limtwidthx, IsImgOpen, shuiyin_img, Nothing, IsTextOpen, TextStr, Nothing, 96, colorIn, fontIn)
        Return img_cut
    End Function


    ''' <summary>
    ''' Same fetch as GetFileToMark, then the photo is placed on bg_img, a clone of the frame
    ''' template, using the form's offset, image-mark and text-mark position settings. The
    ''' parameters limtWidth and limtHeight shadow the form fields of the same names, so here they
    ''' are the background size Button2_Click chose, not the raw settings.
    ''' </summary>
    Function GetBorderMark(ByVal URL As String, ByVal bg_img As Image, ByVal shuiyin_img As Image, ByVal cutbool1 As Boolean, ByVal limtWidth As Integer, ByVal limtHeight As Integer, ByVal IsImgOpen1 As Boolean, ByVal IsTextOpen1 As Boolean, ByVal textstr As Integer, ByVal colorIn As Color, ByVal fontIn As Font)
        Dim img As Image = Nothing : Dim img_cut As Image = Nothing
        Dim request As HttpWebRequest = HttpWebRequest.Create(URL)
        Dim response As HttpWebResponse = request.GetResponse()
        img = New Bitmap(Image.FromStream(response.GetResponseStream()))
        response.Close()
        img_cut = caiji.BorderWatermark(bg_img, py_x, py_y, img, cutbool1, limtWidth, limtHeight, IsImgOpen1, shuiyin_img, pic_x, pic_y, pic_Lwidth, pic_Lheight, IsTextOpen1, textstr, text_x, text_y, Transparentvalue, colorIn, fontIn)
        Return img_cut
    End Function
    ''' <summary>
    ''' Streams one URL straight into Filename in chunks, overwriting any file already there. It is
    ''' Shared and reads no form state; the progress bar is passed in.
    ''' </summary>
    Public Shared Sub DownloadFile(ByVal URL As String, ByVal Filename As String, ByVal Prog As System.Windows.Forms.ProgressBar)
        Dim Req As System.Net.HttpWebRequest = System.Net.WebRequest.Create(URL)
        Dim Resp As System.Net.HttpWebResponse = Req.GetResponse
        Dim iStream As System.IO.Stream
        Dim TotalByteSize As Long = Resp.ContentLength
        Dim ByteSize As Integer
        ' The bar is rescaled to this file's byte length, so in plain mode it shows progress per
        ' file, not per album. A length the server does not send (-1) leaves the bar at 0.
        Prog.Maximum = Math.Max(TotalByteSize, 0)
        iStream = Resp.GetResponseStream
        Dim fs As New System.IO.FileStream(Filename, System.IO.FileMode.Create)
        Dim DownByte As Long = 0
        ' New Byte(1024) gives 1025 bytes, because VB array bounds are inclusive. Example: when
        ' every read fills the buffer, a 5000-byte file moves the bar through 1025, 2050, 3075,
        ' 4100 and 5000.
        Dim by As Byte() = New Byte(1024) {}
        Try
            ByteSize = iStream.Read(by, 0, by.Length)
            Do While ByteSize > 0
                DownByte = ByteSize + DownByte
                ' DoEvents lets the window repaint and other handlers run between chunks, which is
                ' why Button2_Click locks its controls first.
                System.Windows.Forms.Application.DoEvents()
                fs.Write(by, 0, ByteSize)
                Prog.Value = Math.Min(DownByte, Prog.Maximum)
                ByteSize = iStream.Read(by, 0, by.Length)
            Loop
        Finally
            fs.Close()
            iStream.Close()
        End Try
    End Sub
    ''' <summary>
    ''' One checkbox per album of the current list, index for index with qtitlestr and lspicbox; Tag
    ''' holds the album link and Text the image count.
    ''' </summary>
    Dim lsarr() As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Ticks or clears every album checkbox; the Nothing check covers the time before any album
    ''' list has been loaded.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        If Not lsarr Is Nothing Then
            For i As Integer = 0 To numcheckbox - 1
                If CheckBox1.Checked = True Then
                    lsarr(i).Checked = True
                Else
                    lsarr(i).Checked = False
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Supplier title of the current list, used as the supplier folder name and in the status text.
    ''' </summary>
    Dim hometitle As String '主标题
    ''' <summary>
    ''' True when the title is parsed from the fetched page for a typed address, False when whoclick
    ''' has already supplied it in sqlhometitle.
    ''' </summary>
    Dim geturlstate As Boolean = False
    '全局变量放
    Dim sqlhometitle As String
    ''' <summary>
    ''' GetAlbumquick passes Me to caiji.getsmallimg, GetTitle, getimgnum and getdetaillink with
    ''' upper bound numcheckbox - 1 and only then reads these arrays, which are Public and set by
    ''' nothing else in this form.
    ''' </summary>
    Public qimgstr() As String  '图片
    Public qlinkstr() As String  '链接
    Public qimgnumstr() As String '数量
    Public qtitlestr() As String '标题
#End Region
#Region "获取批量相册"
    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        FormErorr.Show()
        ' Centers the form over this one. The division yields a Double, rounded when the Point is
        ' built: this form at x = 100 and width 685 with a child 300 wide gives 100 + 192.5,
        ' stored as 292.
        FormErorr.Location = New Point(Me.Location.X + (Me.Width - FormErorr.Width) / 2, Me.Location.Y + (Me.Height - FormErorr.Height) / 2)
    End Sub
    Private Sub ToolStripButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton4.Click
        WebBrowser2.GoHome()
        Panel2.Hide()
    End Sub
    Private Sub CmdIEbackEnable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdIEbackEnable.Click
        WebBrowser2.GoBack()
    End Sub
    Private Sub CmdIEForwardEnable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdIEForwardEnable.Click
        WebBrowser2.GoForward()
    End Sub
    Private Sub updatabt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles updatabt.Click
        WebBrowser2.Refresh()
    End Sub
    ''' <summary>
    ''' Pop-up windows are cancelled, and the href of the clicked element, when it has one, is opened
    ''' in the embedded browser instead.
    ''' </summary>
    Private Sub WebBrowser2_NewWindow(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles WebBrowser2.NewWindow
        e.Cancel = True
        Dim strCurrentPage As String = CType(sender, WebBrowser).Document.ActiveElement.GetAttribute("href")
        If strCurrentPage <> "" Then WebBrowser2.Url = New System.Uri(strCurrentPage)
    End Sub
    ''' <summary>
    ''' An album address that caiji.IsNeedChangeAblumUrl flags is replaced with the form
    ''' caiji.ChangeAblumUrl returns. The new navigation raises Navigated again, so the chain stops
    ''' only once the address is no longer flagged.
    ''' </summary>
    Private Sub webBrowser2_Navigated(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatedEventArgs) Handles WebBrowser2.Navigated
        Dim newurl As String = Nothing
        Dim url As String = WebBrowser2.Url.ToString
        If caiji.ChkAblumUrl(url) Then '获取相册
            If caiji.IsNeedChangeAblumUrl(url) Then '判断是否要转化地址
                newurl = caiji.ChangeAblumUrl(url)
                WebBrowser2.Navigate(newurl)
            End If
        End If
    End Sub

    Private Sub savepath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles savepath.Click
        If Not downpath = "" Then
            Process.Start(downpath)
        End If
    End Sub
#End Region
#Region "搜店家搜货"
    ''' <summary>
    ''' Lists suppliers whose siteName contains the typed text, one row per match with add icon,
    ''' name, address and contact, then logs the search and whether it found anything to the remote
    ''' search table.
    ''' </summary>
    Public Sub GetShop() '收店家
        ' The name is read before init, because init checks RadioButton3 and that handler can
        ' empty TextBox1.
        Dim shopname As String = TextBox1.Text
        Call init()
        Dim i, j, k As Integer
        i = 0
        j = 0
        k = 0
        For x As Integer = 0 To dataset1.Tables("link").Rows.Count - 1
            ' InStr returns 1 when the searched-for text is empty, so an empty box lists every
            ' supplier.
            If InStr(dataset1.Tables("link").Rows(x).Item(1), shopname) > 0 Then
                Dim sitename, shopqq, urlhome As String
                sitename = dataset1.Tables("link").Rows(x).Item(1)
                ' A null address or contact becomes "", so the icon's Tag always splits into three
                ' parts.
                If IsDBNull(dataset1.Tables("link").Rows(x).Item(2)) Then
                    urlhome = ""
                Else
                    urlhome = dataset1.Tables("link").Rows(x).Item(2)
                End If
                If IsDBNull(dataset1.Tables("link").Rows(x).Item(3)) Then
                    shopqq = ""
                Else
                    shopqq = dataset1.Tables("link").Rows(x).Item(3)
                End If

                Dim qq As New PictureBox
                qq.ImageLocation = "data/add.png"
                qq.Tag = sitename & "|" & urlhome & "|" & shopqq
                ' One row per match, 18 pixels apart: the third match is drawn at y = 41.
                qq.Location = New Point(5, j * 18 + 5)
                qq.Size = New System.Drawing.Size(12, 12)
                qq.Visible = True
                Panel1.Controls.Add(qq)
                AddHandler qq.Click, AddressOf addclick

                Dim i1 As New LinkLabel
                i1.Text = sitename
                i1.Tag = urlhome
                i1.TextAlign = ContentAlignment.MiddleLeft
                i1.Location = New Point(18, j * 18 + 5)
                i1.Size = New System.Drawing.Size(65, 12)
                i1.Visible = True
                Panel1.Controls.Add(i1)
                AddHandler i1.Click, AddressOf whoclick

                Dim i2 As New LinkLabel
                i2.Text = urlhome
                i2.Tag = urlhome
                i2.TextAlign = ContentAlignment.MiddleLeft
                i2.Location = New Point(84, j * 18 + 5)
                i2.Size = New System.Drawing.Size(300, 12)
                i2.Visible = True
                Panel1.Controls.Add(i2)
                AddHandler i2.Click, AddressOf urlclick
                Dim i3 As New Label
                i3.Text = "QQ:" & shopqq
                i3.Tag = shopqq
                i3.TextAlign = ContentAlignment.MiddleLeft
                i3.Location = New Point(385, j * 18 + 5)
                i3.Size = New System.Drawing.Size(260, 12)
                i3.Visible = True
                Panel1.Controls.Add(i3)
                AddHandler i3.Click, AddressOf copyqqclick

                j = j + 1
                k = k + 1
            End If
        Next
        If j = 0 Then
            MsgBox("对不起，没有您要找的店家")
        End If
        Dim yesorno As Integer

        If j = 0 Then
            yesorno = 0
        Else
            yesorno = 1
        End If

        ' OleDb parameters bind by position: the ? marks take values in the order they are added
        ' and the names are not matched, so the AddWithValue order must follow the column list.
        connsql.Open()
        Dim Sqlstr As String = "insert into search (searchname,yesorno,addtime) values(?,?,?)"
        Dim mycom As New OleDb.OleDbCommand(Sqlstr, connsql)
        mycom.Parameters.AddWithValue("@searchname", shopname)
        mycom.Parameters.AddWithValue("@yesorno", yesorno)
        ' The time is stored as text in the current culture's date format.
        mycom.Parameters.AddWithValue("@addtime", CStr(Now()))
        mycom.ExecuteNonQuery()
        connsql.Close()
    End Sub
    Private Sub urlclick(ByVal sender As Object, ByVal e As System.EventArgs) '商家链接
        Dim lb As LinkLabel
        lb = CType(sender, LinkLabel)
        Try
            ' Opens the Tag in IEXPLORE.EXE; when that process cannot be started, a message is
            ' shown instead of the exception.
            Process.Start("IEXPLORE.EXE", lb.Tag.ToString)
        Catch ex As Exception
            MsgBox("错误：找不到，默认的IE浏览器。")
        End Try
    End Sub
    Private Sub copyqqclick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lb As Label
        lb = CType(sender, Label)
        ' Clipboard.SetText rejects an empty string, so a supplier without a contact copies
        ' nothing.
        If Not lb.Tag.ToString = "" Then
            Clipboard.SetText(lb.Tag.ToString)
            MsgBox("点击复制成功")
        End If
    End Sub
    ''' <summary>
    ''' Searches the remote link table directly. Rows whose shoulu_text matches a LIKE pattern are
    ''' read, and each product anchor in that text whose img tag holds the keywords becomes a result
    ''' row: image, title, a mark when Isfixed is 1, supplier name and contact.
    ''' </summary>
    Public Sub GetProduct() '获取所有的商品 没有抓取商品大类
        Dim timenow As DateTime = Now()
        Dim i As Integer = 0
        Dim k As Integer = 0
        Dim scnum As Integer = 0
        ' Both keyword forms are built before init for the same reason as in GetShop. Example:
        ' "moon 2" gives srh2 "moon%2" for LIKE, and srh stays "moon 2" after Regex.Escape, whose
        ' "\ " for each space is turned back into a plain space.
        Dim srh As String = Trim(TextBox1.Text)
        Dim srh2 As String = Replace(srh, " ", "%") '关键字
        srh = Regex.Escape(srh).Replace("\ ", " ")
        Call init()
        If Not srh2 = "" Then
            Try
                connsql.Open()
                Dim mycom As New OleDb.OleDbCommand("select id,siteName,hostName,linkQQ,duli,Isfixed,classid,shoulu_text from link where delyn=1 and IsVerify=1 and youpai=1 and show=1 and shoulu_text like ? order by id desc", connsql)
                ' With srh2 "moon%2" the pattern is "%moon%2%", which matches text holding "moon"
                ' followed somewhere later by "2".
                mycom.Parameters.AddWithValue("@shoulu_text", "%" & srh2 & "%")
                Dim ReadMydb As OleDb.OleDbDataReader = mycom.ExecuteReader()
                If ReadMydb.HasRows Then
                    Dim spurl As String '商品链接
                    Dim sh As String
                    Dim getshopnum As Integer = 0
                    While ReadMydb.Read
                        ' Read by ordinal: 1 siteName, 2 hostName, 3 linkQQ, 5 Isfixed, 7
                        ' shoulu_text. GetString and GetInt32 throw on a null field, and the Catch
                        ' below then closes the connection and ends the whole search.
                        sh = ReadMydb.GetString(7)
                        ' Each space becomes a lazy gap, so "moon 2" turns into "moon(.*?)2" and
                        ' both words must appear, in that order, inside one img tag. After the
                        ' first row no spaces are left, so the replacement happens once.
                        If InStr(srh, " ") > 0 Then
                            srh = Replace(srh, " ", "(.*?)")
                        End If
                        If Not sh = "" Then
                            ' The match covers an anchor wrapping a single img whose attributes
                            ' contain the keywords; caiji.getaurl, GetImgTags and getseartitle are
                            ' then given that matched markup for the link, thumbnail and title.
                            Dim regexp As New Regex("<a[^>]*><img[^>]*" & srh & "[^>]*><\/a>")
                            Dim matchcontent As MatchCollection = regexp.Matches(sh)
                            For Each ket As Match In matchcontent
                                spurl = ket.Value
                                If Not spurl = "" Then
                                    Dim strmyurl As String = caiji.getaurl(spurl)
                                    Dim i9 As New PictureBox '图片
                                    i9.Visible = True
                                    i9.ImageLocation = caiji.getsmallimg(caiji.GetImgTags(spurl))
                                    i9.Tag = strmyurl
                                    ' Results are 80 pixels apart: the image at y = 80i + 5 and
                                    ' the text line at 80i + 37, so the third result (i = 2) has
                                    ' its text at y = 197.
                                    i9.Location = New Point(5, 80 * i + 5)
                                    i9.Size = New System.Drawing.Size(75, 75)
                                    i9.BorderStyle = Windows.Forms.BorderStyle.FixedSingle
                                    Panel1.Controls.Add(i9)
                                    AddHandler i9.Click, AddressOf imgclick
                                    Dim i1 As New LinkLabel '商品名
                                    i1.Text = caiji.getseartitle(spurl)
                                    i1.Tag = strmyurl
                                    i1.TextAlign = ContentAlignment.MiddleLeft
                                    i1.LinkBehavior = Windows.Forms.LinkBehavior.HoverUnderline
                                    i1.Location = New Point(85, 80 * i + 37)
                                    i1.Font = New Font("宋体", 9, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
                                    i1.Size = New System.Drawing.Size(200, 15)
                                    i1.LinkColor = Color.Green
                                    i1.Visible = True
                                    Panel1.Controls.Add(i1)
                                    AddHandler i1.Click, AddressOf urlclick
                                    '检查是不是VIP
                                    If ReadMydb.GetInt32(5) = 1 Then
                                        Dim vipimg As New PictureBox
                                        vipimg.ImageLocation = "data/good.gif"
                                        vipimg.Location = New Point(290, 80 * i + 37)
                                        vipimg.Size = New Size(15, 15)
                                        vipimg.Visible = True
                                        Panel1.Controls.Add(vipimg)
                                    End If
                                    Dim i2 As New LinkLabel '商家名称
                                    i2.Text = "[" & ReadMydb.GetString(1) & "]"
                                    i2.Tag = ReadMydb.GetString(2)
                                    i2.TextAlign = ContentAlignment.MiddleLeft
                                    i2.LinkBehavior = Windows.Forms.LinkBehavior.HoverUnderline
                                    i2.Location = New Point(305, 80 * i + 37)
                                    i2.Size = New System.Drawing.Size(90, 15)
                                    i2.LinkColor = Color.Violet
                                    i2.Visible = True
                                    Panel1.Controls.Add(i2)
                                    AddHandler i2.Click, AddressOf urlclick
                                    Dim i3 As New Label 'QQ
                                    i3.Text = "QQ:" & ReadMydb.GetString(3)
                                    i3.Tag = ReadMydb.GetString(3)
                                    i3.TextAlign = ContentAlignment.MiddleLeft
                                    i3.Location = New Point(400, 80 * i + 37)
                                    i3.Size = New System.Drawing.Size(245, 15)
                                    i3.Visible = True
                                    Panel1.Controls.Add(i3)
                                    AddHandler i3.Click, AddressOf copyqqclick
                                    i = i + 1
                                End If
                            Next
                            regexp = Nothing
                            ' getshopnum counts rows with non-empty shoulu_text; scnum counts
                            ' every row read.
                            getshopnum = getshopnum + 1
                        End If
                        scnum = scnum + 1
                    End While
                    ' DateDiff with DateInterval.Second counts whole-second boundaries crossed, so
                    ' the time shown is in whole seconds.
                    Dim seconds As Long = DateDiff(DateInterval.Second, timenow, Now())
                    MsgBox("查询完毕,时间：" & seconds & "秒。扫描" & scnum & "家供应商,共有" & getshopnum & "家匹配记录。商品匹配：" & i & "件")
                    Panel1.Focus()
                Else
                    MsgBox("对不起，没有您要查询的内容")
                End If
                connsql.Close()
            Catch ex As Exception
                connsql.Close()
                MsgBox("错误：请反馈错误信息")
            End Try
        Else
            MsgBox("请输入查询关键字")
        End If
    End Sub
    ''' <summary>
    ''' Same result layout as GetProduct, but the matching runs in memory: the first call fills the
    ''' searchlink table from adapter3 and later calls reuse it, so rows changed remotely after that
    ''' are not seen while this form lives.
    ''' </summary>
    Public Sub GetQuickProduct() '高速获取商品
        Dim timenow As DateTime = Now()
        Dim i As Integer = 0
        Dim k As Integer = 0
        Dim j, scnum As Integer
        Dim keyword As String = TextBox1.Text
        Call init()
        If searchlinkloaded = False Then
            connsql.Open()
            adapter3.Fill(dataset1, "searchlink")
            connsql.Close()
            searchlinkloaded = True
        End If

        j = 0
        i = 0
        k = 0
        scnum = 0
        Dim sh, srh As String
        srh = Regex.Escape(Trim(keyword)).Replace("\ ", " ")
        Dim countrow As Integer = dataset1.Tables("searchlink").Rows.Count
        If Not srh = "" Then
            For j = 0 To countrow - 1
                ' ToString turns a null shoulu_text into "", which the test below skips.
                sh = dataset1.Tables("searchlink").Rows(j).Item(7).ToString
                If InStr(srh, " ") > 0 Then
                    srh = Replace(srh, " ", "(.*?)")
                End If
                ' The Try sits inside the loop, so a failure on one supplier shows a message and
                ' the scan moves on to the next row.
                Try
                    If Not sh = "" Then
                        Dim spurl As String '商品链接
                        Dim regexp As New Regex("<a[^>]*><img[^>]*" & srh & "[^>]*><\/a>")
                        Dim matchcontent As MatchCollection = regexp.Matches(sh)
                        ' k counts only suppliers with at least one match, unlike getshopnum in
                        ' GetProduct.
                        If matchcontent.Count > 0 Then
                            For Each ket As Match In matchcontent
                                spurl = ket.Value
                                If Not spurl = "" Then
                                    Dim strmyurl As String = caiji.getaurl(spurl)
                                    Dim i9 As New PictureBox '图片
                                    i9.Visible = True
                                    i9.ImageLocation = caiji.getsmallimg(caiji.GetImgTags(spurl))
                                    i9.Tag = strmyurl
                                    i9.Location = New Point(5, 80 * i + 5)
                                    i9.Size = New System.Drawing.Size(75, 75)
                                    i9.BorderStyle = Windows.Forms.BorderStyle.FixedSingle
                                    Panel1.Controls.Add(i9)
                                    AddHandler i9.Click, AddressOf imgclick
                                    Dim i1 As New LinkLabel '商品名
                                    i1.Text = caiji.getseartitle(spurl)
                                    i1.Tag = strmyurl
                                    i1.TextAlign = ContentAlignment.MiddleLeft
                                    i1.LinkBehavior = Windows.Forms.LinkBehavior.HoverUnderline
                                    i1.Location = New Point(85, 80 * i + 37)
                                    i1.Font = New Font("宋体", 9, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
                                    i1.Size = New System.Drawing.Size(200, 15)
                                    i1.LinkColor = Color.Green
                                    i1.Visible = True
                                    Panel1.Controls.Add(i1)
                                    AddHandler i1.Click, AddressOf urlclick
                                    '检查是不是VIP
                                    If CInt(dataset1.Tables("searchlink").Rows(j).Item(5)) = 1 Then
                                        Dim vipimg As New PictureBox
                                        vipimg.ImageLocation = "data/good.gif"
                                        vipimg.Location = New Point(290, 80 * i + 37)
                                        vipimg.Size = New Size(15, 15)
                                        vipimg.Visible = True
                                        Panel1.Controls.Add(vipimg)
                                    End If
                                    Dim i2 As New LinkLabel '商家名称
                                    i2.Text = "[" & dataset1.Tables("searchlink").Rows(j).Item(1).ToString & "]"
                                    i2.Tag = dataset1.Tables("searchlink").Rows(j).Item(2).ToString
                                    i2.TextAlign = ContentAlignment.MiddleLeft
                                    i2.LinkBehavior = Windows.Forms.LinkBehavior.HoverUnderline
                                    i2.Location = New Point(305, 80 * i + 37)
                                    i2.Size = New System.Drawing.Size(90, 15)
                                    i2.LinkColor = Color.Black
                                    i2.Visible = True
                                    Panel1.Controls.Add(i2)
                                    AddHandler i2.Click, AddressOf urlclick
                                    Dim i3 As New Label 'QQ
                                    i3.Text = "QQ:" & dataset1.Tables("searchlink").Rows(j).Item(3)
                                    i3.Tag = dataset1.Tables("searchlink").Rows(j).Item(3)
                                    i3.TextAlign = ContentAlignment.MiddleLeft
                                    i3.Location = New Point(400, 80 * i + 37)
                                    i3.Size = New System.Drawing.Size(245, 15)
                                    i3.Visible = True
                                    Panel1.Controls.Add(i3)
                                    AddHandler i3.Click, AddressOf copyqqclick
                                    i = i + 1
                                End If
                            Next
                            k = k + 1
                        End If
                        regexp = Nothing
                    End If
                    scnum = scnum + 1
                Catch ex As Exception
                    MsgBox("错误：高急速搜索失败，请检查#GetQuickProduct()")
                End Try

            Next
            Dim seconds As Long = DateDiff(DateInterval.Second, timenow, Now())
            MsgBox("查询完毕,时间：" & seconds & "秒。扫描" & scnum & "家供应商,共有" & k & "家匹配记录。商品匹配：" & i & "件")
            Panel1.Focus()
        Else
            MsgBox("请输入查询关键字")
        End If
    End Sub
#End Region
#Region "获取相册快速"
    ''' <summary>
    ''' Loads an album index page and draws each album as a thumbnail, title and checkbox in Panel1.
    ''' The address is converted by caiji.voiletChangeurl and checked before init runs, and TextBox1
    ''' gets it back at the end because init can empty the box. A red TextBox1 marks a rejected
    ''' address or empty content.
    ''' </summary>
    Public Sub GetAlbumquick() '获取相册快速
        If TextBox1.BackColor = Color.Red Then
            TextBox1.BackColor = Color.White
        End If
        Dim txturl As String = caiji.voiletChangeurl(TextBox1.Text)
        If caiji.CheckUrl(txturl) = True Then
            Call init()
            homeurl = caiji.geturlhome(txturl)
            Dim oldshtml As String = caiji.Getpagehtml(txturl) '获取表头
            If geturlstate = True Then
                hometitle = Trim(caiji.GetHomeTitle(oldshtml, homeurl))
            Else
                hometitle = sqlhometitle
            End If
            Dim getnewhtml As String = caiji.getcontent(oldshtml) '分析内容
            If Not getnewhtml = "" Then
                ' The parsed content must contain an <h4> tag; without one the page is reported as
                ' having no pictures or a closed album.
                If InStr(getnewhtml, "<h4>") > 0 Then
                    Dim lsnumimg As Integer = caiji.GetAlbumNum(getnewhtml) '获取相册个数  
                    numcheckbox = lsnumimg
                    Call caiji.getsmallimg(Me, getnewhtml, lsnumimg - 1) '把地址全部放到全局变量 qimgstr() As String 缩略图
                    Call caiji.GetTitle(Me, getnewhtml, lsnumimg - 1) 'qtitlestr() As String 标题
                    Call caiji.getimgnum(Me, getnewhtml, homeurl, lsnumimg - 1) 'qimgnumstr() As String '图片个数
                    Call caiji.getdetaillink(Me, getnewhtml, homeurl, lsnumimg - 1) '相册大图地址 qlinkstr() As String 详细链接
                    Label4.Text = "统计：相册" & numcheckbox & "个，图" & caiji.GetTotalImgNum(qimgnumstr) & "张"
                    Label6.Text = "[" & hometitle & "]"
                    ' Dim ck(n) has n + 1 slots in VB. Indices 0 to lsnumimg - 1 are filled and
                    ' the loops over lsarr stop at numcheckbox - 1, so the extra slot is never
                    ' touched.
                    Dim ck(lsnumimg) As System.Windows.Forms.CheckBox
                    Dim pic(lsnumimg) As System.Windows.Forms.PictureBox

                    Dim i, j, k As Integer
                    For i = 0 To lsnumimg - 1
                        ' Eight albums per row in 80 x 110 cells: thumbnail at the top, title 80
                        ' pixels down, checkbox at 96. Example: album i = 9 is in row 2, column 1,
                        ' so its thumbnail sits at (85, 115).
                        If i Mod 8 = 0 Then
                            j = j + 1
                            k = 0
                        End If

                        Dim i5 As New PictureBox
                        i5.Visible = True
                        i5.ImageLocation = qimgstr(i)
                        i5.Tag = qlinkstr(i)
                        i5.Location = New Point(80 * k + 5, (j - 1) * 110 + 5)
                        i5.Size = New System.Drawing.Size(75, 75)
                        Panel1.Controls.Add(i5)
                        AddHandler i5.Click, AddressOf imgclick
                        AddHandler i5.MouseHover, AddressOf imgMouseHover
                        AddHandler i5.MouseLeave, AddressOf imgMouseLeave
                        pic(i) = i5

                        Dim i3 As New Label
                        i3.Visible = True
                        i3.Location = New Point(80 * k + 5, (j - 1) * 110 + 80)
                        i3.Size = New System.Drawing.Size(75, 16)
                        i3.Text = qtitlestr(i)
                        Panel1.Controls.Add(i3)

                        Dim i4 As New CheckBox
                        i4.Visible = True
                        i4.Text = qimgnumstr(i) & "张图"
                        i4.Tag = qlinkstr(i)
                        i4.Checked = False
                        i4.Location = New Point(80 * k + 5, (j - 1) * 110 + 96)
                        i4.Size = New System.Drawing.Size(75, 16)
                        Panel1.Controls.Add(i4)
                        ck(i) = i4
                        k = k + 1
                    Next
                    ' Published only after the loop, so Button2_Click and CheckBox1 always see the
                    ' full set for this list.
                    lsarr = ck
                    lspicbox = pic
                    TextBox1.Text = txturl
                    Button2.Visible = True
                    Label4.Visible = True
                Else
                    MsgBox("没有图片，或者相册被关闭")
                End If
            Else
                TextBox1.BackColor = Color.Red
                MsgBox("采集的内容为空")
            End If
        Else
            TextBox1.BackColor = Color.Red
            MsgBox("网址格式错误：" & txturl)
        End If
    End Sub
    Dim lspicbox() As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' The Tag is an album or product link. viewinie "true" sends it to IEXPLORE.EXE; any other
    ''' value opens it in the embedded browser panel, where webBrowser2_Navigated may rewrite it.
    ''' </summary>
    Private Sub imgclick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim pic As PictureBox
        pic = CType(sender, PictureBox)
        If viewinie = "true" Then
            Try
                Process.Start("IEXPLORE.EXE", pic.Tag)
            Catch ex As Exception
                MsgBox("错误：找不到，默认的IE浏览器。")
            End Try
        Else
            Panel2.Show()
            WebBrowser2.Navigate(pic.Tag)
        End If
    End Sub
    ''' <summary>
    ''' A border and a hand cursor mark the thumbnail as clickable while hovered; imgMouseLeave
    ''' undoes both.
    ''' </summary>
    Private Sub imgMouseHover(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim pic As PictureBox
        pic = CType(sender, PictureBox)
        pic.BorderStyle = Windows.Forms.BorderStyle.FixedSingle
        pic.Cursor = Cursors.Hand
    End Sub
    Private Sub imgMouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim pic As PictureBox
        pic = CType(sender, PictureBox)
        pic.BorderStyle = Windows.Forms.BorderStyle.None
        pic.Cursor = Cursors.Default
    End Sub
#End Region
    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click
        seForm.Show()
        seForm.Location = New Point(Me.Location.X + (Me.Width - seForm.Width) / 2, Me.Location.Y + (Me.Height - seForm.Height) / 2)
    End Sub
    ''' <summary>
    ''' Saves the renaming switch to config.xml and mirrors it in opensnimgname. It acts only on a
    ''' real change from "false" to "true" or back, so when the stored value is neither word, clicks
    ''' change the checkbox but not the setting.
    ''' </summary>
    Private Sub setdimname_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles setdimname.Click
        If setdimname.Checked = True Then
            If opensnimgname = "false" Then
                suffix = caiji.creatnewname(3, "")
                caiji.editone(pathstr, "Config", "opensnimgname", "true")
                opensnimgname = "true"
            End If
        Else
            If opensnimgname = "true" Then
                suffix = Nothing
                caiji.editone(pathstr, "Config", "opensnimgname", "false")
                opensnimgname = "false"
            End If
        End If
    End Sub
#Region "收藏图片"
    ''' <summary>
    ''' Clears the current list and draws the saved favourites from the local Access file instead.
    ''' </summary>
    Private Sub favorite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles favorite.Click
        Call init()
        Call showaccess()

    End Sub
    ''' <summary>
    ''' The Tag comes from showaccess, whose fourth part is merchantid; it is converted to Integer
    ''' as it is passed.
    ''' </summary>
    Private Sub subclick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim pic As PictureBox = CType(sender, PictureBox)
        Dim picarr() As String = pic.Tag.ToString.Split("|")
        subtoaccess(picarr(3))
    End Sub
#End Region
#Region "安装数据库 授权"
    ''' <summary>
    ''' Saves a supplier as a favourite from a "siteName|hostName|linkQQ" string, which must have at
    ''' least three parts with name and host non-empty. A supplier counts as saved already when
    ''' either its name or its host matches an existing row, so two suppliers sharing a host cannot
    ''' both be kept.
    ''' </summary>
    Public Sub addtoaccess(ByVal gysstr As String)
        If Not gysstr = "" Then
            Dim accessstr() As String = gysstr.Split("|")
            If Not accessstr(0) = "" And Not accessstr(1) = "" Then
                conn.Open(caiji.ConnAccess)
                ' Single quotes are doubled for the SQL literals, so "A'B" is written as 'A''B'.
                Sql = "select * from merchant where merchantname='" & Replace(accessstr(0), "'", "''") & "' or album='" & Replace(accessstr(1), "'", "''") & "'"
                rs.Open(Sql, conn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                ' ADO reports an empty recordset with both EOF and BOF true; any row found means
                ' the supplier is already there.
                If Not (rs.EOF And rs.BOF) Then
                    MsgBox("已经收藏过了")
                Else
                    ' AddNew and Update through the keyset cursor insert the row; merchantid comes
                    ' from the auto-increment column CreatMdb defines.
                    rs.AddNew()
                    rs.Fields("merchantname").Value = accessstr(0)
                    rs.Fields("album").Value = accessstr(1)
                    rs.Fields("linkqq").Value = accessstr(2)
                    rs.Update()
                    MsgBox("收藏成功")
                End If
                rs.Close()
                conn.Close()
            Else
                MsgBox("参数传递错误，请检查数据库")
            End If
        Else
            MsgBox("参数传递错误，请检查addtoaccess函数")
        End If
    End Sub
    ''' <summary>
    ''' Deletes one favourite by id, then clears and redraws the list so the removed row disappears
    ''' at once.
    ''' </summary>
    Private Sub subtoaccess(ByVal gysid As Integer)
        conn.Open(caiji.ConnAccess)
        conn.Execute("delete from merchant where merchantid=" & gysid)
        conn.Close()
        Call init()
        Call showaccess()
    End Sub
    ''' <summary>
    ''' Draws every favourite in the same seven-per-row grid as catclick, with a remove icon instead
    ''' of an add icon. The icon Tag adds merchantid as a fourth part for subclick while
    ''' WhoShowHover reads the first three; the name link's Tag is the saved host, so whoclick loads
    ''' that supplier's albums.
    ''' </summary>
    Public Sub showaccess()
        Dim i, j, k As Integer
        i = 0 : j = 0 : k = 0
        conn.Open(caiji.ConnAccess)
        Sql = "select * from merchant"
        rs.Open(Sql, conn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        If rs.EOF And rs.BOF Then
            MsgBox("对不起没有商家")
        Else
            While Not rs.EOF
                If i Mod 7 = 0 Then
                    j = j + 1
                    k = 0
                End If
                Dim i9 As New PictureBox
                i9.Visible = True
                i9.ImageLocation = "data/sub.png"
                i9.Tag = rs.Fields("merchantname").Value & "|" & rs.Fields("album").Value & "|" & rs.Fields("linkqq").Value & "|" & rs.Fields("merchantid").Value
                i9.Location = New Point(93 * k + 5, (j - 1) * 18 + 5)
                i9.Size = New System.Drawing.Size(12, 12)
                Panel1.Controls.Add(i9)
                AddHandler i9.Click, AddressOf subclick
                AddHandler i9.MouseHover, AddressOf WhoShowHover
                AddHandler i9.MouseLeave, AddressOf WhoShowLeave
                Dim lb As New LinkLabel
                lb.Text = rs.Fields("merchantname").Value
                lb.Tag = rs.Fields("album").Value
                lb.TextAlign = ContentAlignment.MiddleLeft
                lb.Location = New Point(93 * k + 18, (j - 1) * 18 + 5)
                lb.Size = New System.Drawing.Size(65, 12)
                lb.LinkBehavior = Windows.Forms.LinkBehavior.HoverUnderline
                lb.LinkColor = Color.Black
                lb.VisitedLinkColor = Color.Blue
                lb.Visible = True
                Panel1.Controls.Add(lb)
                AddHandler lb.Click, AddressOf whoclick
                i = i + 1
                k = k + 1
                rs.MoveNext()
            End While
        End If
        rs.Close()
        conn.Close()
    End Sub
#End Region
#Region "单选交换                 "
    ''' <summary>
    ''' Switches to product search: the results browser is shown and Panel1 hidden. Label2's help
    ''' text depends on openquicksearch, and the Add call moves Label2 into Panel1.
    ''' </summary>
    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        Panel1.Controls.Clear() : Panel4all.Visible = False
        TextBox1.Text = "" : Button1.Text = "搜索商品"
        If openquicksearch = "true" Then
            Label2.Text = "第一次搜索需要4-9分钟，想要结果，请耐心等待。" & vbCrLf & "搜索引擎将访问所有的安福又拍网，进行信息搜索。" & vbCrLf & "第二次以后搜索，只需花1-2秒就可以完成搜索。" & vbCrLf & "多个关键字，用空格分开。例如：登月 2代 粉红"
        Else
            Label2.Text = "多个关键字，用空格分开。例如：登月 2代 粉红" & vbCrLf & "搜索引擎将访问所有的安福又拍网，进行信息搜索。" & vbCrLf & "多关键词搜索事件比较长，请耐心等待。"
        End If
        Label2.Location = New Point(140, 110) : Label2.ForeColor = Color.Red
        Label2.Visible = True
        Panel1.Controls.Add(Label2)

        Panel1.Hide()
        WebBrowser3.Show()
    End Sub
    ''' <summary>
    ''' Switches to supplier search in the results browser; TextBox1 is emptied and its red error
    ''' color cleared.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        Panel1.Controls.Clear() : Panel4all.Visible = False
        TextBox1.Text = "" : TextBox1.BackColor = Color.White : Button1.Text = "搜索店家"
        Panel1.Hide()
        WebBrowser3.Show()
    End Sub
    ''' <summary>
    ''' Album mode: Panel1 and Panel4all come back, and the box and button are re-enabled in case a
    ''' web search left them locked.
    ''' </summary>
    Private Sub RadioButton3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton3.CheckedChanged
        Panel1.Controls.Clear() : Panel4all.Visible = True
        TextBox1.Enabled = True : Button1.Enabled = True
        TextBox1.Text = "" : TextBox1.BackColor = Color.White : Button1.Text = "获取相册"
        Panel1.Show() : WebBrowser3.Hide()
    End Sub
    ''' <summary>
    ''' Red marks the last address as rejected by GetAlbumquick; the first click clears it so a new
    ''' one can be typed.
    ''' </summary>
    Private Sub TextBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.Click
        If TextBox1.BackColor = Color.Red Then
            TextBox1.Text = "" : TextBox1.BackColor = Color.White
        End If
    End Sub
#End Region
#Region "收藏清秋链接"
    ''' <summary>
    ''' Centers FormFavorite the same way LinkLabel1 centers its form, then calls Favoriteinit on
    ''' it.
    ''' </summary>
    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        FormFavorite.Show()
        FormFavorite.Location = New Point(Me.Location.X + (Me.Width - FormFavorite.Width) / 2, Me.Location.Y + (Me.Height - FormFavorite.Height) / 2)
        FormFavorite.Favoriteinit()
    End Sub
#End Region
#Region "保存数据信息"
    ''' <summary>
    ''' Inserts one row into the remote Error table over connsql; as in GetShop, the values bind by
    ''' position and the time is stored as text.
    ''' </summary>
    Public Sub SaveError(ByVal title As String, ByVal content As String, ByVal mobile As String)
        connsql.Open()
        Dim Sqlstr As String = "insert into Error (title,content,mobile,addtime) values(?,?,?,?)"
        Dim mycom As New OleDb.OleDbCommand(Sqlstr, connsql)
        mycom.Parameters.AddWithValue("@title", title)
        mycom.Parameters.AddWithValue("@content", content)
        mycom.Parameters.AddWithValue("@mobile", mobile)
        mycom.Parameters.AddWithValue("@addtime", CStr(Now()))
        mycom.ExecuteNonQuery()
        connsql.Close()
    End Sub
#End Region

    ''' <summary>
    ''' Creates the local favourites database as a Jet 4 file (Engine Type=5) with one table,
    ''' merchant, keyed on the auto-increment merchantid. The favourite methods read or write only
    ''' merchantid, merchantname, album and linkqq. Any failure, such as a file already at the path,
    ''' is shown in a message box.
    ''' </summary>
    Public Sub CreatMdb(ByVal lsmdbpath As String)
        Dim objADOXCatalog As New ADOX.Catalog
        Dim objTable1 As ADOX.Table
        Dim objColumnPK As ADOX.Column
        Dim objcol1 As ADOX.Column
        Dim objcol2 As ADOX.Column
        Dim objcol3 As ADOX.Column
        Dim objcol4 As ADOX.Column
        Dim objcol5 As ADOX.Column
        Dim objcol6 As ADOX.Column
        Dim Objcol7 As ADOX.Column
        Dim Objcol8 As ADOX.Column
        Try
            objADOXCatalog.Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & lsmdbpath & ";Jet OLEDB:Engine Type=5")
            '建表
            objTable1 = New ADOX.Table
            With objTable1
                .Name = "merchant"
            End With
            '(包括建主键)
            objColumnPK = New ADOX.Column
            ' ParentCatalog is set before the Properties collection is touched, because ADOX
            ' exposes provider properties such as AutoIncrement only once a column is tied to a
            ' catalog.
            With objColumnPK
                .ParentCatalog = objADOXCatalog
                .Type = ADOX.DataTypeEnum.adInteger
                .Name = "merchantid"
                .Properties("Jet OLEDB:Allow Zero Length").Value = False
                .Properties("AutoIncrement").Value = True
            End With
            objTable1.Columns.Append(objColumnPK, ADOX.DataTypeEnum.adInteger)
            objcol1 = New ADOX.Column
            With objcol1
                .ParentCatalog = objADOXCatalog
                .Name = "merchantname"
                .Properties("Nullable").Value = True
                .Type = ADOX.DataTypeEnum.adWChar
                .DefinedSize = 50
            End With

            objTable1.Columns.Append(objcol1, ADOX.DataTypeEnum.adWChar)

            objcol2 = New ADOX.Column
            With objcol2
                .ParentCatalog = objADOXCatalog
                .Name = "cellphone"
                .Properties("Nullable").Value = True
                .Type = ADOX.DataTypeEnum.adWChar
                .DefinedSize = 20
            End With
            objTable1.Columns.Append(objcol2, ADOX.DataTypeEnum.adWChar)

            objcol3 = New ADOX.Column
            With objcol3
                .ParentCatalog = objADOXCatalog
                .Name = "telephone"
                .Properties("Nullable").Value = True
                .Type = ADOX.DataTypeEnum.adWChar
                .DefinedSize = 20
            End With
            objTable1.Columns.Append(objcol3, ADOX.DataTypeEnum.adWChar)

            objcol4 = New ADOX.Column
            With objcol4
                .ParentCatalog = objADOXCatalog
                .Name = "merchantdate"
                .Properties("Nullable").Value = True
                .Type = ADOX.DataTypeEnum.adDate
            End With
            objTable1.Columns.Append(objcol4, ADOX.DataTypeEnum.adWChar)

            objcol5 = New ADOX.Column
            With objcol5
                .ParentCatalog = objADOXCatalog
                .Name = "album"
                .Properties("Nullable").Value = True
                .Type = ADOX.DataTypeEnum.adWChar
                .DefinedSize = 50
            End With
            objTable1.Columns.Append(objcol5, ADOX.DataTypeEnum.adWChar)

            objcol6 = New ADOX.Column
            With objcol6
                .ParentCatalog = objADOXCatalog
                .Name = "merorder"
                .Properties("Nullable").Value = True
                .Type = ADOX.DataTypeEnum.adInteger
            End With
            objTable1.Columns.Append(objcol6, ADOX.DataTypeEnum.adWChar)

            Objcol7 = New ADOX.Column
            With Objcol7
                .ParentCatalog = objADOXCatalog
                .Name = "cofpid"
                .Properties("Nullable").Value = True
                .Type = ADOX.DataTypeEnum.adInteger
            End With
            objTable1.Columns.Append(Objcol7, ADOX.DataTypeEnum.adWChar)

            Objcol8 = New ADOX.Column
            With Objcol8
                .ParentCatalog = objADOXCatalog
                .Name = "linkqq"
                .Properties("Nullable").Value = True
                .Type = ADOX.DataTypeEnum.adWChar
                .DefinedSize = 50
            End With
            objTable1.Columns.Append(Objcol8, ADOX.DataTypeEnum.adWChar)



            ' The primary key is declared after the column it names, and appending the table to
            ' the catalog last is what writes it into the file.
            objTable1.Keys.Append("PrimaryKey", ADOX.KeyTypeEnum.adKeyPrimary, "merchantid")
            objADOXCatalog.Tables.Append(objTable1)
            objTable1 = Nothing
            objADOXCatalog = Nothing
            '建表完成

        Catch ex As Exception

            MsgBox(ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Opens the feature page in the default browser.
    ''' </summary>
    Private Sub LinkLabel2_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        Process.Start("http://www.album-tool.example/html/feature.html")
    End Sub
    ''' <summary>
    ''' DocumentCompleted also fires for each frame; the ReadyState test waits for the whole
    ''' document before the controls locked by Button1_Click are re-enabled.
    ''' </summary>
    Private Sub webBrowser3_DocumentCompleted(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser3.DocumentCompleted
        If WebBrowser3.ReadyState = WebBrowserReadyState.Complete Then
            WebBrowser3.Focus()
            TextBox1.Enabled = True : Button1.Enabled = True
        End If
    End Sub

End Class
