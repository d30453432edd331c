''' <summary>
''' Tests YupooCrawler.AlbumCollector by calling its members on hand-built pages, addresses, temp
''' files and bitmaps, and comparing the results as text, arrays or pixels. Helpers build an
''' album-list page, plain and white-rimmed bitmaps, and pixel-region checks. Each Fact then covers
''' one area: reading an album list into the form arrays, normalising album addresses, building
''' names and saving text, the XML settings file, scaling and watermarking, search, and the
''' split-number arithmetic. Temp files are deleted in Finally blocks, so a failed assertion leaves
''' none behind.
''' </summary>
Public Class AlbumCollectorTests
    ''' <summary>
    ''' xUnit makes a new instance of the test class for each Fact, so each test gets its own
    ''' collector.
    ''' </summary>
    Private ReadOnly c As New YupooCrawler.AlbumCollector
    ''' <summary>
    ''' The border test draws its expected "07" with this same font, so the pixels it compares come
    ''' from one font.
    ''' </summary>
    Private ReadOnly font As New Font(FontFamily.GenericSansSerif, 10)

    ' Most members return Object; compare them as the program uses them, as text.
    Private Shared Sub Eq(expected As String, actual As Object)
        ' Comparing as text lets numbers and strings be checked alike, for example Eq("0007", ...)
        ' against a padded number string.
        Assert.Equal(expected, CStr(actual))
    End Sub

    ' Stands in for the form: the collector writes these fields late-bound, as it does on FormDYP.
    Public Class FormStandIn
        Public qimgstr() As String, qtitlestr() As String, qimgnumstr() As String, qlinkstr() As String
    End Class

    ' An album-list page like the site's: counts in <strong> on www, in <b> on v; the heading, image
    ' and count before CONTENT must be ignored; album 102 is locked. Album 103's link is absolute on
    ' www only (on v such a link would itself match the thumbnail pattern up to the next ".jpg").
    Private Shared Function AlbumPage(host As String, tag As String) As String
        Dim sb As New StringBuilder("<html><head><title>Shop:A的相册 - 又拍网</title></head><body>" & vbLf &
            "<h4>Friends</h4><img src=""http://photo.yupoo.com/other/1/s.jpg"" /><" & tag & ">999</" & tag & ">" & vbLf & "<!-- CONTENT -->" & vbLf)
        For Each it In {"101|Shoes A|12|/", "102|Bags B|7|/", "103|Hats C|30|" & If(host = "http://www.yupoo.com", host & "/", "/")}
            Dim p = it.Split("|"c), href = p(3) & "photos/shopa/albums/" & p(0) & "/"
            sb.Append($"<li><a href=""{href}""><img src=""http://photo.yupoo.com/shopa/{p(0)}/x.jpg"" /></a>")
            ' The lock icon is an extra img between the thumbnail and the heading; the test still
            ' expects album 102's own thumbnail, so the icon must not be taken as one.
            If p(0) = "102" Then sb.Append("<img src=""http://v.yupoo.com/img/icon_lock.gif"" />")
            sb.Append($"<h4><a href=""{href}"">{p(1)}</a></h4><{tag}>{p(2)}</{tag}></li>" & vbLf)
        Next
        Return sb.Append("<!-- END CONTENT -->" & vbLf & "</body></html>").ToString()
    End Function

    <Fact>
    Sub AlbumListPageFillsTheFormArrays()
        For Each host In {"http://www.yupoo.com", "http://v.yupoo.com"}
            Dim page = AlbumPage(host, If(host = "http://v.yupoo.com", "b", "strong"))
            ' The colon becomes "_", and the "的相册 - 又拍网" suffix is dropped when present; the bare
            ' title gives the same result.
            Assert.Equal("Shop_A", c.GetHomeTitle(page, host))
            Assert.Equal("Shop_A", c.GetHomeTitle("<title>Shop:A</title>", host))
            Dim content As String = c.getcontent(page)
            Assert.StartsWith("<!-- CONTENT -->", content)
            Assert.EndsWith("<!-- END CONTENT -->", content)
            Dim n As Integer = c.GetAlbumNum(content), f As New FormStandIn
            ' Three albums are found: the heading, image and 999 count before CONTENT are left
            ' out, and locked album 102 still counts.
            Assert.Equal(3, n)
            ' The last argument is the highest index to fill, n - 1 = 2, so each array gets three
            ' entries.
            c.getsmallimg(f, content, n - 1)
            c.GetTitle(f, content, n - 1)
            c.getimgnum(f, content, host, n - 1)
            c.getdetaillink(f, content, host, n - 1)
            Assert.Equal({"http://photo.yupoo.com/shopa/101/x.jpg", "http://photo.yupoo.com/shopa/102/x.jpg", "http://photo.yupoo.com/shopa/103/x.jpg"}, f.qimgstr)
            Assert.Equal({"Shoes A", "Bags B", "Hats C"}, f.qtitlestr)
            Assert.Equal({"12", "7", "30"}, f.qimgnumstr)
            ' Every link is made absolute with the host and gets "?style=story". This includes
            ' album 103, whose link was already absolute.
            Assert.Equal({"101", "102", "103"}.Select(Function(id) host & "/photos/shopa/albums/" & id & "/?style=story"), f.qlinkstr)
            ' 12 + 7 + 30 = 49.
            Assert.Equal(49, c.GetTotalImgNum(f.qimgnumstr))
        Next
        ' The count tag follows the host: a www page read as the v host finds no counts, which sum to 0.
        Dim g As New FormStandIn
        c.getimgnum(g, c.getcontent(AlbumPage("http://www.yupoo.com", "strong")), "http://v.yupoo.com", 2)
        ' New String(2) {} holds three Nothing entries: the array is still sized for three albums,
        ' but no count is found.
        Assert.Equal(New String(2) {}, g.qimgnumstr)
        Assert.Equal(0, c.GetTotalImgNum(g.qimgnumstr))
        ' An empty page gives "", while a page without the CONTENT markers gives Nothing.
        Eq("", c.getcontent(""))
        Assert.Null(c.getcontent("<p>no list</p>"))
        ' "@" joins the headings, so it is taken out of the content: a title holding one stays one title.
        Dim at As New FormStandIn, list As String = c.getcontent(AlbumPage("http://www.yupoo.com", "strong").Replace("Bags B", "Bags@B"))
        c.GetTitle(at, list, c.GetAlbumNum(list) - 1)
        ' "Bags@B" comes back as "BagsB".
        Assert.Equal({"Shoes A", "BagsB", "Hats C"}, at.qtitlestr)
        Assert.Equal(0, CInt(c.GetAlbumNum("<p>no albums</p>")))
        ' With no albums the count is 0 and the last index is -1, and GetTitle then leaves an
        ' empty array.
        c.GetTitle(at, "<p>no albums</p>", -1)
        Assert.Empty(at.qtitlestr)
    End Sub

    <Fact>
    Sub AddressRulesNormaliseAlbumUrlsOrGiveAMessage()
        ' Each row pairs an input with its expected result: a normalised album-list address, or a
        ' message for input that is empty, malformed, on another site or not an album address.
        Dim cases(,) As String = {
            {"http://www.yupoo.com/photos/shopa/albums/101/?style=thumbnail", "http://www.yupoo.com/photos/shopa/albums/"},
            {"http://v.yupoo.com/photos/shopa/albums/", "http://v.yupoo.com/photos/shopa/albums/"},
            {"http://shopa.yupoo.com/", "http://www.yupoo.com/photos/shopa/albums/"},
            {"http://shopa.v.yupoo.com/", "http://v.yupoo.com/photos/shopa/albums/"},
            {"http://www.yupoo.com/explore/", "非相册链接地址"},
            {"http://example.com/photos/shopa/albums/101/", "对不起暂时只支持采集又拍"},
            {"www yupoo com", "链接格式不正确"},
            {"", "对不起，采集地址不能为空"}}
        For k = 0 To cases.GetUpperBound(0)
            Dim r As String = c.voiletChangeurl(cases(k, 0))
            Assert.Equal(cases(k, 1), r)
            Assert.Equal(r.StartsWith("http://"), c.CheckUrl(r)) ' how GetAlbumquick tells an address from a message
        Next
        Eq("http://v.yupoo.com", c.geturlhome("http://v.yupoo.com/photos/shopa/albums/"))
        ' geturlhome gives scheme and host, with or without a path after them.
        Eq("http://v.yupoo.com", c.geturlhome("http://v.yupoo.com"))

        ' Without a trailing slash the album address is rejected, yet "?style=detail" directly
        ' after the id is accepted.
        Dim a = "http://www.yupoo.com/photos/shopa/albums/9"
        For Each ok In {a & "/", a & "/?style=thumbnail", a & "?style=detail", "http://v.yupoo.com/photos/shopa/albums/9/"}
            Assert.True(c.ChkAblumUrl(ok), ok)
        Next
        For Each bad In {a, "http://www.yupoo.com/photos/shopa/", a & "/extra/", "http://example.com/photos/shopa/albums/9/", "not a url"}
            Assert.False(c.ChkAblumUrl(bad), bad)
        Next
        ' Only the story form needs no change. The thumbnail form and the bare "/" form both do.
        Assert.Equal({False, True, True}, {"/?style=story", "/?style=thumbnail", "/"}.Select(Function(t) c.IsNeedChangeAblumUrl(a & t)))
        For Each old In {a & "/?style=thumbnail", a & "/?style=detail", a & "/"}
            Assert.Equal(a & "/?style=story", c.ChangeAblumUrl(old))
        Next
    End Sub

    ''' <summary>
    ''' Two-digit year, then month, day, hour, minute and second without padding. Month 3, day 5,
    ''' 9:07:04 adds "35974" after the year digits.
    ''' </summary>
    Private Shared Function Stamp() As String
        Dim t = Now
        Return t.ToString("yy") & t.Month & t.Day & t.Hour & t.Minute & t.Second
    End Function

    <Fact>
    Sub NamesAreBuiltCleanedAndSaved()
        For k = 1 To 20
            ' Checked twenty times: kind 1 gives the text, "_" and three digits, the first of them
            ' not 0.
            Assert.True(CStr(c.creatnewname(1, "abc")) Like "abc_[1-9]##")
        Next
        ' Stamps are taken before and after, since the clock may pass a second between them. Kind
        ' 3 is the bare stamp, and kind 2 is the stamp plus three digits.
        Dim s1 = Stamp(), n3 As String = c.creatnewname(3, ""), n2 As String = c.creatnewname(2, ""), s2 = Stamp()
        Assert.Contains(n3, {s1, s2})
        Assert.True(n2 Like s1 & "[1-9]##" OrElse n2 Like s2 & "[1-9]##", n2)
        ' The part after "@" is padded by getbackstr: "7" becomes "0007", giving "A_0007".
        Eq("A_0007", c.creatnewname(4, "A@7"))
        ' Five digits after "@" give four digits with a nonzero first digit instead of the given
        ' number.
        Assert.True(CStr(c.creatnewname(4, "A@12345")) Like "A_[1-9]###")
        ' Without "@" there is no second part, so the lookup past the end of the split throws.
        Assert.Throws(Of IndexOutOfRangeException)(Sub() c.creatnewname(4, "A7"))
        Assert.Equal({"0007", "0042", "0123", "1234"}, {"7", "42", "123", "1234"}.Select(Function(s) CStr(c.getbackstr(s))))
        ' Empty input gives four digits whose first digit is not 0.
        Assert.True(CStr(c.getbackstr("")) Like "[1-9]###")

        Dim u = "http://photo.yupoo.com/shopa/101/pic.big.jpg"
        ' Mode 0 cuts only at the last dot, so "pic.big.jpg" gives "pic.big". Mode 1 gives the
        ' extension, mode 2 the folder with its slash, and any other mode "". A name without a dot
        ' has extension "".
        Eq("pic.big", c.getfilename(u, 0))
        Eq("jpg", c.getfilename(u, 1))
        Eq("http://photo.yupoo.com/shopa/101/", c.getfilename(u, 2))
        Eq("", c.getfilename(u, 3))
        Eq("", c.getfilename("noext", 1))
        ' Each of " * / : < > ? [ \ | becomes "_", while "]" is kept.
        Eq("a_b_c_d_e_f_g_h_i_j_k]", c.SanitizeFileName("a""b*c/d:e<f>g?h[i\j|k]"))

        Dim p = Path.GetTempFileName()
        Try
            ' The file is first filled with 200 characters, more than the 36 bytes savepath
            ' writes. The byte check therefore also shows that the old content is cut off.
            File.WriteAllText(p, New String("x"c, 200))
            Dim text = "鞋子,包包" & vbCrLf & "A_,B_" & vbCrLf & "3,2"
            c.savepath(p, text)
            ' Expects UTF-16 little-endian with its byte-order mark.
            Assert.Equal(Encoding.Unicode.GetPreamble().Concat(Encoding.Unicode.GetBytes(text)), File.ReadAllBytes(p))
        Finally
            File.Delete(p)
        End Try
    End Sub

    Private Function Xml(path As String, name As String) As String
        Return c.GetreadonlyXMl(path, name)
    End Function

    <Fact>
    Sub SettingsFileIsCreatedReadAndEdited()
        Dim p = Path.GetTempFileName(), missing = p & ".none"
        Try
            ' createXML writes the given savepath and its defaults, for example Transparent 190
            ' and py_y 151.
            c.createXML(p, "C:\down\")
            Eq("C:\down\", Xml(p, "savepath"))
            Eq("190", Xml(p, "Transparent"))
            Eq("示例网", Xml(p, "TextMark"))
            ' Names are matched case-sensitively: TextMark and textmark are two different
            ' elements.
            Eq("1", Xml(p, "textmark"))
            ' A setting with no element, such as TextStr before it is saved, gives Nothing, the
            ' same as an unknown name.
            Assert.Null(Xml(p, "TextStr"))
            Assert.Null(Xml(p, "nosuchname"))
            ' sqlip is fetched when the file is made; with no server that fails and "error" is stored.
            Dim ip = c.ReaderSxml("http://config.example/config.xml", "ip")
            If Environ("http_proxy") = "" AndAlso Environ("HTTP_PROXY") = "" Then Assert.Equal("error", ip)
            ' Whatever ReaderSxml gives now must match what createXML stored. If(..., "") lets
            ' Nothing and "" compare equal.
            Assert.Equal(If(ip, ""), If(Xml(p, "sqlip"), ""))

            c.editone(p, "Config", "savepath", "D:\new\")
            c.modifXML(p, "Config", {"py_x", "TextStr"}, {"30", "水印"})
            Eq("D:\new\", Xml(p, "savepath"))
            Eq("30", Xml(p, "py_x"))
            Eq("水印", Xml(p, "TextStr"))
            ' py_y was not in the edit lists, so it keeps its default.
            Eq("151", Xml(p, "py_y"))

            c.editone(missing, "Config", "ad", "false")
            ' Editing a file that does not exist creates nothing, and reading it gives Nothing.
            Assert.False(File.Exists(missing))
            Assert.Null(Xml(missing, "ad"))
            File.WriteAllText(p, "<Config><SetPara>")
            ' A file that is not well-formed XML gives "" rather than Nothing.
            Assert.Equal("", Xml(p, "ad"))
        Finally
            File.Delete(p)
        End Try
    End Sub

    Private Shared Function Bmp(w As Integer, h As Integer, col As Color) As Bitmap
        Dim b As New Bitmap(w, h, PixelFormat.Format32bppArgb)
        Using g = Graphics.FromImage(b)
            g.Clear(col)
        End Using
        Return b
    End Function

    ' A mark with a 2-pixel white rim, the corner colour Maketransparent keys out.
    Private Shared Function Mark(w As Integer, h As Integer, col As Color) As Bitmap
        Dim b = Bmp(w, h, Color.White)
        Using g = Graphics.FromImage(b), br As New SolidBrush(col)
            g.FillRectangle(br, 2, 2, w - 4, h - 4)
        End Using
        Return b
    End Function

    ''' <summary>
    ''' True if any pixel of the rectangle differs from bg, with alpha included.
    ''' </summary>
    Private Shared Function Changed(b As Bitmap, r As Rectangle, bg As Color) As Boolean
        For y = r.Top To r.Bottom - 1
            For x = r.Left To r.Right - 1
                If b.GetPixel(x, y).ToArgb <> bg.ToArgb Then Return True
            Next
        Next
        Return False
    End Function

    ' The photo colour fills the box: inside it has that colour, outside stays white; blur is the
    ' width of the smoothed edge a scaled drawing leaves (libgdiplus bleeds one pixel out).
    Private Shared Sub AssertBox(b As Bitmap, r As Rectangle, col As Color, Optional blur As Integer = 0)
        Assert.Equal(col.ToArgb, b.GetPixel(r.Left + 1 + blur, r.Top + 1 + blur).ToArgb)
        Assert.Equal(col.ToArgb, b.GetPixel(r.Right - 2 - blur, r.Bottom - 2 - blur).ToArgb)
        For Each pt In {New Point(r.Left - 1 - blur, r.Top), New Point(r.Left, r.Top - 1 - blur), New Point(r.Right + blur, r.Bottom - 1), New Point(r.Right - 1, r.Bottom + blur)}
            Assert.Equal(Color.White.ToArgb, b.GetPixel(pt.X, pt.Y).ToArgb)
        Next
    End Sub

    Private Function Cut(photo As Bitmap, boolcut As Boolean, width As Integer) As Bitmap
        ' Every mark is off, so only the scaling is tested.
        Return c.CYPPWatermark(photo, boolcut, width, False, Nothing, Nothing, False, "", Nothing, 96, Color.Yellow, font)
    End Function

    <Fact>
    Sub CYPPWatermarkScalesToAWidthAndDrawsMarks()
        Dim photo = Bmp(200, 120, Color.Blue)
        ' Without cutting, the same bitmap comes back whatever the width.
        Assert.Same(photo, Cut(photo, False, 50))
        Dim small = Cut(photo, True, 100)
        ' 200x120 scaled to width 100 keeps the ratio: 120 * 100 / 200 = 60.
        Assert.Equal(New Size(100, 60), small.Size)
        Assert.Equal(Color.Blue.ToArgb, small.GetPixel(50, 30).ToArgb)
        Assert.Equal(New Size(300, 180), Cut(photo, True, 300).Size)
        ' Width 0 gives a 750-wide picture: 120 * 750 / 200 = 450.
        Assert.Equal(New Size(750, 450), Cut(photo, True, 0).Size)
        ' A width equal to the photo's own returns the input itself.
        Assert.Same(photo, Cut(photo, True, 200))

        ' Cut with marks: a new 100x60 picture, the mark centred at alpha 96 with its rim keyed out,
        ' the text at (10,10); the input stays untouched.
        Dim marked = c.CYPPWatermark(photo, True, 100, True, Mark(10, 10, Color.Red), Nothing, True, "AB", Nothing, 96, Color.Yellow, font)
        Assert.Equal(New Size(100, 60), marked.Size)
        Dim px = marked.GetPixel(50, 30)
        ' Red over blue at alpha 96 gives R about 255 * 96 / 255 = 96 and B about 255 - 96 = 159,
        ' hence the ranges.
        Assert.InRange(px.R, 70, 120)
        Assert.InRange(px.B, 135, 185)
        ' (45,25) is the keyed-out rim corner of the mark centred in 100x60, so the photo shows
        ' through there.
        Assert.Equal(Color.Blue.ToArgb, marked.GetPixel(45, 25).ToArgb)
        Assert.True(Changed(marked, New Rectangle(10, 10, 25, 15), Color.Blue))
        Assert.False(Changed(photo, New Rectangle(0, 0, 200, 120), Color.Blue))

        ' Marks without cutting are drawn on the input itself, centred on its own size.
        Dim photo2 = Bmp(100, 60, Color.Blue)
        Assert.Same(photo2, c.CYPPWatermark(photo2, False, 0, True, Mark(10, 10, Color.Red), Nothing, True, "AB", Nothing, 96, Color.Yellow, font))
        Assert.InRange(photo2.GetPixel(50, 30).R, 70, 120)
        Assert.True(Changed(photo2, New Rectangle(10, 10, 25, 15), Color.Blue))
    End Sub

    <Fact>
    Sub BorderWatermarkPlacesThePhotoInItsThreeWays()
        ' Fits the limits: centred across, top at (BG height + py_y - photo height) / 2,
        ' with the picture mark at alpha 190 and the number drawn as "07".
        Dim bg = Bmp(100, 100, Color.White)
        ' The 40x20 photo fits inside 60x50. Across, (100 - 40) / 2 = 30, and the top is (100 + 20
        ' - 20) / 2 = 50. The 20x10 mark sits at (70,2), and number 7 is drawn at (5,5).
        Dim r = c.BorderWatermark(bg, 10, 20, Bmp(40, 20, Color.Red), True, 60, 50, True, Mark(20, 10, Color.Blue), 70, 2, 20, 10, True, 7, 5, 5, 190, Color.Black, font)
        Assert.Same(bg, r)
        AssertBox(r, New Rectangle(30, 50, 40, 20), Color.Red)
        Dim px = r.GetPixel(80, 7)
        Assert.InRange(px.B, 250, 255)
        ' Blue at alpha 190 over white keeps B at 255 and leaves R about 255 - 190 = 65.
        Assert.InRange(px.R, 45, 85)
        Assert.Equal(Color.White.ToArgb, r.GetPixel(70, 2).ToArgb)
        Dim expect = Bmp(100, 100, Color.White)
        Using g = Graphics.FromImage(expect)
            g.DrawString("07", font, Brushes.Black, 5, 5)
        End Using
        Assert.True(Changed(r, New Rectangle(5, 5, 20, 15), Color.White))
        ' The rows 0..44 and columns 0..59 lie above the photo and left of the mark, so only the
        ' number is drawn there. They must match a plain white bitmap with "07".
        For y = 0 To 44
            For x = 0 To 59
                Assert.Equal(expect.GetPixel(x, y).ToArgb, r.GetPixel(x, y).ToArgb)
            Next
        Next

        ' Taller than limtHeight: the photo shrunk to limtHeight high and as wide as the height
        ' ratio gives (40 * 50/100 = 20), at py_y, centred across; its red top half stays on top.
        Dim tall = Bmp(40, 100, Color.Lime)
        Using g = Graphics.FromImage(tall)
            g.FillRectangle(Brushes.Red, 0, 0, 40, 50)
        End Using
        r = c.BorderWatermark(Bmp(100, 100, Color.White), 10, 20, tall, True, 60, 50, False, Nothing, 0, 0, 0, 0, False, 1, 0, 0, 190, Color.Black, font)
        ' The photo becomes 20x50 at x = (100 - 20) / 2 = 40 and y = 20. Its red half covers y
        ' 20..44 and lime covers y 45..69.
        Assert.Equal(Color.Red.ToArgb, r.GetPixel(50, 30).ToArgb)
        Assert.Equal(Color.Lime.ToArgb, r.GetPixel(50, 60).ToArgb)
        For Each pt In {New Point(38, 45), New Point(61, 45), New Point(50, 18), New Point(50, 71)}
            Assert.Equal(Color.White.ToArgb, r.GetPixel(pt.X, pt.Y).ToArgb)
        Next

        ' Wider than limtWidth: stretched into limtWidth x limtHeight at (py_x, py_y).
        r = c.BorderWatermark(Bmp(100, 100, Color.White), 10, 20, Bmp(80, 20, Color.Red), True, 60, 50, False, Nothing, 0, 0, 0, 0, False, 1, 0, 0, 190, Color.Black, font)
        ' Blur 1 allows for the one-pixel smoothed edge of the stretched drawing.
        AssertBox(r, New Rectangle(10, 20, 60, 50), Color.Red, 1)
    End Sub

    <Fact>
    Sub MaketransparentCapsAlphaAndKeysOutTheCornerColour()
        Dim b = Bmp(3, 2, Color.White)
        b.SetPixel(1, 0, Color.FromArgb(255, 200, 0, 0))
        b.SetPixel(2, 0, Color.FromArgb(100, 0, 200, 0))
        ' (0,0) is white, so every white pixel, (0,1) included, gets alpha 0. The opaque red is
        ' capped to alpha 190 with its colour kept, and the alpha of 100 is already below the cap
        ' and stays.
        Assert.Same(b, c.Maketransparent(b, 190))
        Assert.Equal(0, CInt(b.GetPixel(0, 0).A))
        Assert.Equal(0, CInt(b.GetPixel(0, 1).A))
        Assert.Equal(190, CInt(b.GetPixel(1, 0).A))
        Assert.InRange(b.GetPixel(1, 0).R, 195, 205)
        Assert.Equal(100, CInt(b.GetPixel(2, 0).A))
        Dim o = Bmp(2, 2, Color.White)
        ' With 255 nothing changes, not even the pixels that match the corner colour.
        Assert.Same(o, c.Maketransparent(o, 255))
        Assert.False(Changed(o, New Rectangle(0, 0, 2, 2), Color.White))
    End Sub

    <Fact>
    Sub SearchFindsAlbumsAndProductsInPages()
        Dim h = "http://www.yupoo.com"
        Dim list = "<h4><a href=""/photos/shopa/albums/1/"">Nike Air 2010</a></h4>" & vbLf &
                   "<h4><a href=""/photos/shopa/albums/2/"">Adidas run@fast</a></h4>" & vbLf &
                   "<h4><a href=""http://www.yupoo.com/photos/shopa/albums/3/"">Nike Air Max</a></h4>"
        ' All the words must appear, in any order. Album 3's absolute link is kept, and
        ' "?style=story" is added.
        Assert.Equal("Nike Air Max@http://www.yupoo.com/photos/shopa/albums/3/?style=story", c.searchkeyfunc(list, " Nike Max ", h))
        ' Albums 1 and 3 both hold "Nike", and the result holds only album 3.
        Assert.Equal("Nike Air Max@http://www.yupoo.com/photos/shopa/albums/3/?style=story", c.searchkeyfunc(list, "Nike", h))
        ' The relative link gets the host, and "@" is taken out of the title, as in the album
        ' list.
        Assert.Equal("Adidas runfast@http://www.yupoo.com/photos/shopa/albums/2/?style=story", c.searchkeyfunc(list, "run", h))
        Assert.Equal("", c.searchkeyfunc(list, "Puma", h))
        Assert.Equal("", c.searchkeyfunc(list, " ", h))

        Dim item1 = "<a href=""/photos/shopa/albums/5/""><img src=""http://photo.yupoo.com/shopa/5/small.jpg"" alt=""登月 2代"" /></a>"
        Dim item2 = "<a href=""http://v.yupoo.com/photos/shopa/albums/6/""><img src=""http://photo.yupoo.com/shopa/6/small.png"" alt=""Moon 3"" /></a>"
        Dim shop = "<li>" & item1 & "</li>" & vbLf & "<li>" & item2 & "</li>"
        ' Each matching <li> content is returned followed by "|"; the match may be in the alt text
        ' or in the image address.
        Assert.Equal(item1 & "|", CStr(c.getsear(shop, "登月 2代")))
        Assert.Equal(item1 & "|" & item2 & "|", CStr(c.getsear(shop, "small")))
        ' No match gives Nothing, while an empty page gives "".
        Assert.Null(c.getsear(shop, "Sun"))
        Eq("", c.getsear("", "Sun"))
        ' What GetProduct takes from each hit: the link, the thumbnail and the title.
        Eq("http://v.yupoo.com/photos/shopa/albums/5/", c.getaurl(item1))
        Eq("<img src=""http://photo.yupoo.com/shopa/5/small.jpg"" alt=""登月 2代"" />", c.GetImgTags(item1))
        Eq("http://photo.yupoo.com/shopa/5/small.jpg", c.getsmallimg(c.GetImgTags(item1)))
        Eq("登月 2代", c.getseartitle(item1))
        Eq("http://v.yupoo.com/photos/shopa/albums/6/", c.getaurl(item2))
        Eq("http://photo.yupoo.com/shopa/6/small.png", c.getsmallimg(c.GetImgTags(item2)))
        Eq("Moon 3", c.getseartitle(item2))
    End Sub

    <Fact>
    Sub SplitRangesAreCountedAndChecked()
        ' With bounds 3 and 6, values up to 3 come back as they are, 4..6 give 10 plus their
        ' distance from 3 (5 gives 12), and 7 gives 0.
        Assert.Equal({1, 3, 11, 12, 13, 0}, {1, 3, 4, 5, 6, 7}.Select(Function(w) CInt(c.caifenjinwei(w, 3, 6))))
        Assert.Equal(5, CInt(c.caifenjinwei(5, 4, 6)))
        ' Three parts of 5 make 15, and the remainder 17 - 15 = 2 becomes a fourth part. With 8
        ' split as 4,4 there is no remainder and no extra part.
        Eq("5,5,5,2", c.getonenumre(3, 5, 17))
        Eq("4,4", c.getonenumre(2, 4, 8))
        ' Each comma-separated item must be a number. "2.5" passes, while an empty item fails.
        Assert.Equal({True, False, False, True}, {"3,5,2", "3,x,2", "3,,2", "2.5,1"}.Select(Function(l) CBool(c.arrallisnum(l))))
        Assert.Equal(10, CInt(c.GetArrIntSum("3,5,2")))
        Assert.Equal(3, CInt(c.GetArrIntSum("2.5,1"))) ' CInt rounds 2.5 to even
        ' Drops the last comma-separated item, and a single item gives "".
        Eq("A_,B_", c.CutLastArr("A_,B_,C_"))
        Eq("", c.CutLastArr("5"))
        Dim lists = {"0, 2,3", "0,2", "", "0", "a,B", "1,2"}, items = {"2", "4", "0", "", "b", " 2"}
        ' Only an exact entry matches: spaces inside the list are ignored (" 2" in "0, 2,3"), but
        ' the item itself is not trimmed, case must match, and an empty item or empty list never
        ' matches.
        Assert.Equal({True, False, False, False, False, False}, lists.Select(Function(l, i) CBool(c.checkin(l, items(i)))))
    End Sub
End Class
