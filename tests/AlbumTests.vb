Imports System.Text.RegularExpressions

''' <summary>
''' Album lists, suppliers, downloads (plain, renamed, watermarked, framed) and links to IE through
''' FormDYP as the program builds it, behind the licence check, over the album site stand-in; and
''' the library's fetching calls over the same site.
''' </summary>
Public Class AlbumTests
    Private Const Home As String = "http://www.yupoo.com"
    ''' <summary>
    ''' Folder named by the ALBUM_DIR variable; MakeUser writes each user's albums under it and
    ''' Sources reads them back, and if the variable is unset Path.Combine throws on the Nothing
    ''' part.
    ''' </summary>
    Private Shared ReadOnly Site As String = Environment.GetEnvironmentVariable("ALBUM_DIR")

    ' A new user on the site with albums a, b, c… of counts(i) images w x h, each of one colour of
    ' its own, named 01.png, 02.jpg, 03.png… in turn.
    Private Shared Function MakeUser(w As Integer, h As Integer, ParamArray counts() As Integer) As String
        Dim user As String = "u" & Guid.NewGuid().ToString("N").Substring(0, 12)
        For i As Integer = 0 To counts.Length - 1
            Dim dir As String = Directory.CreateDirectory(Path.Combine(Site, user, ChrW(97 + i))).FullName
            For k As Integer = 1 To counts(i)
                Using b As New Bitmap(w, h), g As Graphics = Graphics.FromImage(b)
                    ' Red is 230 - 60i, green is (40k) Mod 256 because * binds tighter than Mod,
                    ' and blue is 200 - 25k. For example, image 2 of album b is (170, 80, 150).
                    ' Blue turns negative from k = 9 and red from album index 4, and FromArgb then
                    ' throws, so at most 8 images and 4 albums can be made.
                    g.Clear(Color.FromArgb(230 - 60 * i, 40 * k Mod 256, 200 - 25 * k))
                    ' Odd numbers are saved as PNG and even numbers as JPEG, giving 01.png, 02.jpg
                    ' and so on, so both extensions are checked by Names.
                    b.Save(Path.Combine(dir, k.ToString("00") & If(k Mod 2 = 1, ".png", ".jpg")), If(k Mod 2 = 1, ImageFormat.Png, ImageFormat.Jpeg))
                End Using
            Next
        Next
        Return user
    End Function

    Private Shared Function Sources(user As String, album As String) As String()
        ' Ordinal order of the full paths is image number order, because the names are zero-padded
        ' to two digits.
        Return Directory.GetFiles(Path.Combine(Site, user, album)).OrderBy(Function(f) f, StringComparer.Ordinal).ToArray()
    End Function

    Private Shared Function Down(ParamArray parts() As String) As String
        ' Downloads are expected under a downalbum folder in the current directory, followed by
        ' the folder and file parts given.
        Return Path.Combine({Directory.GetCurrentDirectory(), "downalbum"}.Concat(parts).ToArray())
    End Function

    Private Shared Function Click(form As Cjyp.FormDYP, handler As String, sender As Object) As List(Of String)
        ' Calls the private handler by name and returns the list Run yields, which the tests
        ' compare with expected message texts; an empty list means no message was shown.
        Return Run(Sub() CallPrivate(form, handler, sender, EventArgs.Empty))
    End Function

    ' A licensed FormDYP showing the user's album list.
    Private Shared Function Open(user As String) As Cjyp.FormDYP
        ' StartFormDYP with no argument gives the licensed form, as opposed to StartFormDYP(False)
        ' in the first test.
        Dim form As Cjyp.FormDYP = StartFormDYP()
        Assert.Empty(Run(Sub()
                             form.Show()
                             form.TextBox1.Text = Home & "/photos/" & user & "/albums/"
                             CallPrivate(form, "Button1_Click", form.Button1, EventArgs.Empty)
                         End Sub))
        Return form
    End Function

    ' Ticks the albums by index (none given: 全选, ticked anew) and downloads them (Button2).
    Private Shared Function Download(form As Cjyp.FormDYP, Optional split As String = "", Optional albums() As Integer = Nothing) As List(Of String)
        Return Run(Sub()
                       Dim boxes = form.Panel1.Controls.OfType(Of CheckBox)().ToList()
                       ' When no indexes are given, CheckBox1 is cleared and then set so that its
                       ' change always takes effect, which ticks every album. An empty array ticks
                       ' nothing more and keeps the current ticks.
                       If albums Is Nothing Then form.CheckBox1.Checked = False : form.CheckBox1.Checked = True Else albums.ToList().ForEach(Sub(i) boxes(i).Checked = True)
                       ' TextBox2 holds the split sizes, for example "2,3"; an empty string means
                       ' no split.
                       form.TextBox2.Text = split
                       CallPrivate(form, "Button2_Click", form.Button2, EventArgs.Empty)
                   End Sub)
    End Function

    ' The saved images of a folder in source order, matched to their sources by bytes, as names
    ' without extension (the extension must be the source's).
    Private Shared Function Names(folder As String, srcs() As String) As String()
        ' Album text files are left out, and the count must equal the number of sources, so no
        ' image may be missing or extra.
        Dim files = Directory.GetFiles(folder).Where(Function(f) Not f.EndsWith(".txt")).ToList()
        Assert.Equal(srcs.Length, files.Count)
        Return srcs.Select(Function(s)
                               ' Single requires exactly one saved file per source with identical
                               ' bytes, so downloads must be saved unchanged. Each image has a
                               ' colour of its own, so no two sources share bytes.
                               Dim f As String = files.Single(Function(x) File.ReadAllBytes(x).SequenceEqual(File.ReadAllBytes(s)))
                               Assert.Equal(Path.GetExtension(s), Path.GetExtension(f))
                               Return Path.GetFileNameWithoutExtension(f)
                           End Function).ToArray()
    End Function

    ' Names PREFIX_0001… in groups: each group a new numeric prefix counting from 0001. Gives the
    ' group sizes, "2,3", and the prefixes.
    Private Shared Function Groups(names() As String, Optional prefixes As List(Of String) = Nothing) As String
        Dim sizes As New List(Of Integer), seen As List(Of String) = If(prefixes, New List(Of String))
        For Each n As String In names
            ' A renamed file is at least nine digits, an underscore and a four-digit counter, such
            ' as 123456789_0001.
            Dim m As Match = Regex.Match(n, "^(\d{9,})_(\d{4})$")
            Assert.True(m.Success, n)
            ' A new group starts whenever the prefix differs from the last one, and a prefix
            ' coming back after another group fails the next assert.
            If seen.Count = 0 OrElse seen.Last() <> m.Groups(1).Value & "_" Then
                Assert.DoesNotContain(m.Groups(1).Value & "_", seen)
                seen.Add(m.Groups(1).Value & "_") : sizes.Add(0)
            End If
            sizes(sizes.Count - 1) += 1
            ' The counter must equal the position in its group, so the third name of a group must
            ' end in 0003.
            Assert.Equal(sizes.Last().ToString("0000"), m.Groups(2).Value)
        Next
        ' For example, P_0001, P_0002, Q_0001, Q_0002, Q_0003 give "2,3".
        Return String.Join(",", sizes)
    End Function

    <Fact>
    Sub WithoutTheLicenceLoadAndButton1Refuse()
        Dim form As Cjyp.FormDYP = StartFormDYP(False)
        ' Without the licence, showing the form and clicking Button1 each give exactly one
        ' message, no config.xml is written and no albums are listed.
        Assert.Equal({"服务器正在维护"}, Run(Sub() form.Show()))
        Assert.Equal({"对不起，这个版本已经不能用了"}, Click(form, "Button1_Click", form.Button1))
        Assert.False(File.Exists("config.xml"))
        Assert.Empty(form.Panel1.Controls)
    End Sub

    <Fact>
    Sub AlbumListFromAListOrUserAddressAndARedBoxForOthers()
        Dim user As String = MakeUser(40, 30, 4, 2)
        Dim list As String = Home & "/photos/" & user & "/albums/"
        Dim form As Cjyp.FormDYP = StartFormDYP()
        Run(Sub() form.Show())
        ' The list address and the user's subdomain address must both produce the same listing,
        ' and TextBox1 is rewritten to the list form.
        For Each address As String In {list, "http://" & user & ".yupoo.com/"}
            form.TextBox1.Text = address
            Assert.Empty(Click(form, "Button1_Click", form.Button1))
            Assert.Equal(list, form.TextBox1.Text)
            ' Each album's thumbnail is the address of its first image on the photo host.
            Assert.Equal({"a", "b"}.Select(Function(a) "http://photo.yupoo.com/" & user & "/" & a & "/01.png"), form.Panel1.Controls.OfType(Of PictureBox)().Select(Function(p) p.ImageLocation))
            Assert.Equal({"a", "b"}, form.Panel1.Controls.OfType(Of Label)().Select(Function(l) l.Text))
            Assert.Equal({"4张图", "2张图"}, form.Panel1.Controls.OfType(Of CheckBox)().Select(Function(c) c.Text))
            ' The album's story-style address is kept in the CheckBox Tag.
            Assert.Equal(list & "b/?style=story", form.Panel1.Controls.OfType(Of CheckBox)().Last().Tag)
            Assert.Equal("统计：相册2个，图6张", form.Label4.Text)
            Assert.Equal("[" & user & "]", form.Label6.Text)
        Next
        ' Each bad address gives a message naming its problem and turns TextBox1 red, while the
        ' two thumbnails listed before stay in place.
        For Each bad As String() In {({"http://www.example.com/", "对不起暂时只支持采集又拍"}), ({"www.yupoo.com/photos/" & user, "链接格式不正确"})}
            form.TextBox1.Text = bad(0)
            Assert.Equal({"网址格式错误：" & bad(1)}, Click(form, "Button1_Click", form.Button1))
            Assert.Equal(Color.Red, form.TextBox1.BackColor)
            Assert.Equal(2, form.Panel1.Controls.OfType(Of PictureBox)().Count())
        Next
    End Sub

    <Fact>
    Sub SupplierNameListsItsAlbumsAndDownloadsIntoItsFolder()
        Dim user As String = MakeUser(40, 30, 2, 1)
        Dim name As String = "商家" & user.Substring(1, 6)
        Using cn As New Npgsql.NpgsqlConnection(Db)
            cn.Open()
            ' Adds a supplier row whose hostname is the user's subdomain address, so that the
            ' supplier list can load that user's albums.
            Dim insert As New Npgsql.NpgsqlCommand("insert into link (sitename,hostname,linkqq,classid,youpai,delyn,isverify,show) values (@n,@h,'10001','',1,1,1,1) returning id", cn)
            insert.Parameters.AddWithValue("n", name)
            insert.Parameters.AddWithValue("h", "http://" & user & ".yupoo.com/")
            Dim id As Integer = CInt(insert.ExecuteScalar())
            ' The Finally block deletes the row even when an assertion fails, so later runs do not
            ' list a leftover supplier.
            Try
                Dim form As Cjyp.FormDYP = StartFormDYP()
                Assert.Empty(Run(Sub()
                                     form.Show()
                                     Dim all As LinkLabel = form.Controls.OfType(Of LinkLabel)().Single(Function(l) l.Text = "全部")
                                     CallPrivate(form, "catclickall", all, EventArgs.Empty)
                                 End Sub))
                Dim supplier As LinkLabel = form.Panel4all.Controls.OfType(Of LinkLabel)().Single(Function(l) l.Text = name)
                Assert.Empty(Click(form, "whoclick", supplier))
                Assert.Equal("[" & name & "]", form.Label6.Text)
                Assert.Equal({"2张图", "1张图"}, form.Panel1.Controls.OfType(Of CheckBox)().Select(Function(c) c.Text))
                ' Only album a is ticked; its files go under a folder named after the supplier,
                ' not the user.
                Assert.Empty(Download(form, albums:={0}))
                Assert.Equal("2", Groups(Names(Down(name, "a"), Sources(user, "a"))))
                ' After the download, downalbum must hold only the supplier's folder, and album b
                ' must not have been fetched.
                Assert.Equal({Down(name)}, Directory.GetDirectories(Down()))
                Assert.False(Directory.Exists(Down(name, "b")))
            Finally
                Dim del As New Npgsql.NpgsqlCommand("delete from link where id = @id", cn)
                del.Parameters.AddWithValue("id", id)
                del.ExecuteNonQuery()
            End Try
        End Using
    End Sub

    <Fact>
    Sub SelectAllAndPlainDownloadSavesEveryPageAndMarksTheThumbnails()
        Dim user As String = MakeUser(40, 30, 4, 2, 1)
        Dim form As Cjyp.FormDYP = Open(user)
        Run(Sub()
                ' Unticking setdimname and running its click handler sets opensnimgname to
                ' "false", which turns renaming off; ticking CheckBox1 then ticks all three
                ' albums.
                form.setdimname.Checked = False
                CallPrivate(form, "setdimname_Click", form.setdimname, EventArgs.Empty)
                form.CheckBox1.Checked = True
            End Sub)
        Assert.Equal("false", form.opensnimgname)
        Dim boxes = form.Panel1.Controls.OfType(Of CheckBox)().ToList()
        Assert.All(boxes, Sub(c) Assert.True(c.Checked))
        Run(Sub() boxes(2).Checked = False)
        ' An empty index array leaves albums a and b ticked and c unticked.
        Assert.Empty(Download(form, albums:={})) ' a and b, as ticked
        For Each album As String In {"a", "b"}
            ' Without renaming, the saved names are digits only, at least nine of them, with no
            ' counter.
            Assert.All(Names(Down(user, album), Sources(user, album)), Sub(n) Assert.Matches("^\d{9,}$", n))
        Next
        Assert.False(Directory.Exists(Down(user, "c")))
        Dim marks = form.Panel1.Controls.OfType(Of PictureBox)().Select(Function(p) String.Join(" ", p.Controls.OfType(Of PictureBox)().Select(Function(m) m.ImageLocation)))
        ' Each downloaded album's thumbnail gets a child PictureBox showing data/download.png, and
        ' album c gets none.
        Assert.Equal({"data/download.png", "data/download.png", ""}, marks)
        ' The download clears every tick, so clicking Button2 again only sets the prompt in
        ' Label6.
        Assert.All(boxes, Sub(c) Assert.False(c.Checked))
        Assert.Empty(Click(form, "Button2_Click", form.Button2))
        Assert.Equal("请选择要下载的相册", form.Label6.Text)
    End Sub

    <Fact>
    Sub RenamedDownloadNumbersImagesInGroupsAndWritesTheAlbumFile()
        Dim user As String = MakeUser(40, 30, 5, 2)
        Dim form As Cjyp.FormDYP = Open(user)
        ' Renaming is on by default, unlike the previous test, which turned it off.
        Assert.True(form.setdimname.Checked)
        Dim a() As String = Sources(user, "a")
        Assert.Empty(Download(form))
        Assert.Equal("5", Groups(Names(Down(user, "a"), a)))
        Assert.Equal("2", Groups(Names(Down(user, "b"), Sources(user, "b"))))
        ' Each case gives the split, the expected groups and the expected message. "2" repeats
        ' until the 5 images run out, giving 2,2,1, and "2,3" is used as given. "2,2" covers only
        ' 4 of the 5 images, so a message is shown and all 5 fall into one group.
        For Each c As String() In {({"2", "2,2,1", ""}), ({"2,3", "2,3", ""}), ({"2,2", "5", "拆分总数量跟下载的数量不符，按正常命名"})}
            ' The album folder is removed before each case so that Names sees only that run's
            ' files.
            Directory.Delete(Down(user, "a"), True)
            Assert.Equal(If(c(2) = "", {}, {c(2)}), Download(form, c(0), {0}))
            Assert.Equal(c(1), Groups(Names(Down(user, "a"), a)))
        Next
        ' Without album folders the images go to the user's folder, with the album's text file.
        form.creatalbumfile = "false"
        Assert.Empty(Download(form, "2,3", {0}))
        Dim prefixes As New List(Of String)
        Assert.Equal("2,3", Groups(Names(Down(user), a), prefixes))
        Dim bytes() As Byte = File.ReadAllBytes(Down(user, "a.txt"))
        ' The first two bytes, FF FE, are the UTF-16 little-endian byte order mark, which is why
        ' the rest is decoded with Encoding.Unicode.
        Assert.Equal({&HFF, &HFE}, bytes.Take(2).Select(Function(x) CInt(x)))
        ' The file has three lines: the title twice, the prefixes with their underscores joined by
        ' commas, and the split, for example "a,a", "123456789_,987654321_" and "2,3".
        Assert.Equal("a,a" & vbCrLf & String.Join(",", prefixes) & vbCrLf & "2,3", Encoding.Unicode.GetString(bytes, 2, bytes.Length - 2))
        ' Each album's file holds its own title, prefix and count, the second album's as the first's.
        Assert.Empty(Download(form))
        ' ReadAllText detects the byte order mark and drops it, so the pattern can start at the
        ' title.
        Assert.Matches("^b\r\n\d{9,}_\r\n2$", File.ReadAllText(Down(user, "b.txt")))
    End Sub

    ' Pixels of b inside r that differ from expect(x, y) by more than 40 in some channel.
    Private Shared Function Changed(b As Bitmap, r As Rectangle, expect As Func(Of Integer, Integer, Color)) As Integer
        ' For example, with an expected colour of (100,100,100), a pixel of (150,100,100) counts
        ' as changed and one of (140,100,100) does not.
        Dim n As Integer = 0
        ' Right and Bottom are exclusive, so exactly r.Width × r.Height pixels are checked.
        For x As Integer = r.Left To r.Right - 1
            For y As Integer = r.Top To r.Bottom - 1
                Dim p As Color = b.GetPixel(x, y), q As Color = expect(x, y)
                If {Math.Abs(CInt(p.R) - q.R), Math.Abs(CInt(p.G) - q.G), Math.Abs(CInt(p.B) - q.B)}.Max() > 40 Then n += 1
            Next
        Next
        Return n
    End Function

    ' The saved images of an album, renamed under one prefix, in source order.
    Private Shared Function Saved(folder As String) As Bitmap()
        ' Under one prefix the zero-padded counter sorts ordinally, so file order is counter
        ' order; Groups("3") also requires all three images to share a single prefix.
        Dim files = Directory.GetFiles(folder).OrderBy(Function(f) f, StringComparer.Ordinal).ToArray()
        Assert.Equal("3", Groups(files.Select(Function(f) Path.GetFileNameWithoutExtension(f)).ToArray()))
        Return files.Select(Function(f) New Bitmap(f)).ToArray()
    End Function

    <Fact>
    Sub WatermarkAndFrameModesMarkEverySavedImage()
        ' Three 600 × 400 images in album a, each of one colour.
        Dim user As String = MakeUser(600, 400, 3)
        Dim form As Cjyp.FormDYP = Open(user)
        ' The logo and frame files are saved in the current directory, because ImgPath and
        ' BorderImgPath are set below as bare file names.
        Dim folder As String = Directory.GetCurrentDirectory(), grey As Color = Color.FromArgb(220, 220, 220)
        ' The logo: blue in a white edge, which Maketransparent keys out; the frame: 800 x 601 grey.
        Using logo As New Bitmap(40, 40), g As Graphics = Graphics.FromImage(logo), frame As New Bitmap(800, 601), g2 As Graphics = Graphics.FromImage(frame)
            g.Clear(Color.White) : g.FillRectangle(Brushes.Blue, 2, 2, 36, 36)
            logo.Save(Path.Combine(folder, "logo.png"), ImageFormat.Png)
            g2.Clear(grey)
            frame.Save(Path.Combine(folder, "frame.png"), ImageFormat.Png)
        End Using
        ' These settings turn on the image and text watermarks, with "W" in black, and shrink
        ' images to a width of 300, so 600 × 400 becomes 300 × 200.
        form.WaterMarkOpen = "true" : form.ImgMark = "true" : form.ImgPath = "logo.png"
        form.TextMark = "true" : form.TextStr = "W" : form.TextColor = "0|0|0"
        form.cutbool = True : form.TYwidth = "300"
        ' Each source is a single colour, so its top-left pixel stands for every pixel, and the
        ' tolerance of 40 in Changed absorbs small shifts.
        Dim src() As Color = Sources(user, "a").Select(Function(s) New Bitmap(s).GetPixel(0, 0)).ToArray()
        ' Mixes m into c at a weight of alpha/255 using integer division. For example,
        ' (230,40,175) with blue at 96 gives (143,24,205).
        Dim blend As Func(Of Color, Color, Integer, Color) = Function(c, m, alpha) Color.FromArgb((c.R * (255 - alpha) + m.R * alpha) \ 255, (c.G * (255 - alpha) + m.G * alpha) \ 255, (c.B * (255 - alpha) + m.B * alpha) \ 255)
        Assert.Empty(Download(form))
        Dim marked() As Bitmap = Saved(Down(user, "a"))
        For k As Integer = 0 To 2
            Dim b As Bitmap = marked(k), c As Color = src(k)
            Assert.Equal(New Size(300, 200), b.Size)
            ' The logo centred at 96 of 255, the text at 10,10, nothing else.
            Assert.Equal(0, Changed(b, New Rectangle(135, 85, 30, 30), Function(x, y) blend(c, Color.Blue, 96)))
            ' This confirms that the logo really changed each of the 900 pixels from the plain
            ' colour.
            Assert.Equal(30 * 30, Changed(b, New Rectangle(135, 85, 30, 30), Function(x, y) c))
            ' The 80 × 80 box at 10,10 holds the text: at least 200 of its 6400 pixels must
            ' change.
            Assert.InRange(Changed(b, New Rectangle(10, 10, 80, 80), Function(x, y) c), 200, 6400)
            Assert.Equal(0, Changed(b, New Rectangle(180, 0, 120, 80), Function(x, y) c))
            Assert.Equal(0, Changed(b, New Rectangle(0, 130, 300, 70), Function(x, y) c))
        Next
        ' Frame mode: the photo centred a little low on the background, the logo at 587,97 in 138 x 54,
        ' the running number at 24,17.
        Directory.Delete(Down(user, "a"), True)
        form.BorderOpen = "true" : form.BorderImgPath = "frame.png"
        Assert.Empty(Download(form))
        Dim framed() As Bitmap = Saved(Down(user, "a"))
        For k As Integer = 0 To 2
            Dim b As Bitmap = framed(k), c As Color = src(k), before As Bitmap = framed(Math.Max(k - 1, 0))
            Assert.Equal(New Size(800, 601), b.Size)
            ' A 596 × 396 area starting at 102,178 must be plain photo colour, and the checks
            ' below require grey above it at rows 155 to 173 and to its left in columns 0 to 97.
            Assert.Equal(0, Changed(b, New Rectangle(102, 178, 596, 396), Function(x, y) c))
            Assert.Equal(0, Changed(b, New Rectangle(0, 155, 800, 19), Function(x, y) grey))
            Assert.Equal(0, Changed(b, New Rectangle(0, 178, 98, 396), Function(x, y) grey))
            ' Blue at 190 over grey works out to (56,56,246) in the logo area.
            Assert.Equal(0, Changed(b, New Rectangle(600, 106, 110, 36), Function(x, y) blend(grey, Color.Blue, 190)))
            ' The number box is 130 × 85, which is 11050 pixels, and at least 300 of them must
            ' differ from grey.
            Assert.InRange(Changed(b, New Rectangle(20, 15, 130, 85), Function(x, y) grey), 300, 11050)
            ' Each image's number area must differ from the previous image's in at least 50
            ' pixels, so the numbers really change from image to image.
            If k > 0 Then Assert.InRange(Changed(b, New Rectangle(20, 15, 130, 85), Function(x, y) before.GetPixel(x, y)), 50, 11050)
        Next
    End Sub

    <Fact>
    Sub ThumbnailAndSiteLinkOpenInIe()
        Dim user As String = MakeUser(40, 30, 1)
        Dim form As Cjyp.FormDYP = Open(user)
        ' With viewinie set to "true", both clicks should open their address in IE, and the
        ' addresses are read back from the file named by IE_LOG.
        form.viewinie = "true"
        Assert.Empty(Click(form, "imgclick", form.Panel1.Controls.OfType(Of PictureBox)().Single()))
        Assert.Empty(Click(form, "urlclick", New LinkLabel With {.Tag = "http://" & user & ".yupoo.com/"}))
        Dim want() As String = {Home & "/photos/" & user & "/albums/a/?style=story", "http://" & user & ".yupoo.com/"}
        Dim log As String() = {}
        ' Polls up to 100 times, 100 ms apart (about ten seconds), until both addresses have been
        ' logged.
        For i As Integer = 1 To 100
            If File.Exists(Environment.GetEnvironmentVariable("IE_LOG")) Then log = File.ReadAllLines(Environment.GetEnvironmentVariable("IE_LOG"))
            If want.All(Function(w) log.Contains(w)) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        ' The log lines that mention this user must be exactly the two expected addresses in any
        ' order, so an address opened twice fails.
        Assert.Equal(want.OrderBy(Function(l) l), log.Where(Function(l) l.Contains(user)).OrderBy(Function(l) l))
    End Sub

    <Fact>
    Sub CollectorFetchesPagesImagesTitlesAndSettings()
        Dim user As String = MakeUser(40, 30, 7, 2)
        Dim c As New YupooCrawler.AlbumCollector, album As String = Home & "/photos/" & user & "/albums/"
        Dim list As String = CStr(c.Getpagehtml(album))
        Assert.Contains("<h4><a href=""/photos/" & user & "/albums/b/"">b</a></h4>", list)
        ' getcontent and GetAlbumNum together find the 2 albums on the list page.
        Assert.Equal(2, c.GetAlbumNum(c.getcontent(list)))
        Assert.Equal("", c.Getpagehtml(""))
        ' Album a's 7 images span three pages, which come back joined by "@": the story address
        ' first, then ?page=2 and ?page=3.
        Dim pages As String = CStr(c.GetOtherPage(album & "a/?style=story", Home))
        Assert.Equal(album & "a/?style=story@" & album & "a/?page=2@" & album & "a/?page=3", pages)
        ' Album b fits on one page and comes back alone, without "@".
        Assert.Equal(album & "b/?style=story", c.GetOtherPage(album & "b/?style=story", Home))
        Dim images = Regex.Matches(CStr(c.GetAllImg(pages, Home)), "http://photo\.yupoo\.com/[^""]+").Cast(Of Match)().Select(Function(m) m.Value)
        ' The photo addresses are pulled out of GetAllImg's result and must match the sources one
        ' for one, in source order.
        Assert.Equal(Sources(user, "a").Select(Function(s) "http://photo.yupoo.com/" & user & "/a/" & Path.GetFileName(s)), images)
        Assert.Equal("b", c.GetShowTitle(album & "b/?style=story", Home))
        ' ReaderSxml returns the named value from the XML at the given address: "open" from one
        ' file and "ip" from the other.
        Assert.Equal("false", c.ReaderSxml("http://www.album-tool.example/config.xml", "open"))
        Assert.Equal("127.0.0.1", c.ReaderSxml("http://config.example/config.xml", "ip"))
    End Sub
End Class
