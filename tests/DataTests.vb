''' <summary>
''' The jobs on the supplier database (the SQL stand-in) and the favourites database, through FormDYP
''' behind the licence check.
''' </summary>
Public Class DataTests

    Private Shared Function Sql(ByVal text As String) As DataTable
        Dim table As New DataTable
        Using conn As New Npgsql.NpgsqlConnection(Db), da As New Npgsql.NpgsqlDataAdapter(text, conn)
            da.Fill(table)
        End Using
        Return table
    End Function

    ''' <summary>
    ''' Empties the tables and adds suppliers A (classes 2 and 3, youpai, with two products), B (class 3)
    ''' and a hidden one, and eleven categories in reverse classorder.
    ''' </summary>
    Private Shared Sub Suppliers()
        ' Resetting identity makes the search log's ids restart at 1, so the "order by id" read in
        ' the search test matches the order of the GetShop calls; the error table is cleared here
        ' as well.
        Sql("truncate link, class, search, error restart identity")
        ' classorder is 20 − n, so 类1 gets 19 and 类11 gets 9; the start-up test expects 类11 first
        ' and 类2 last, which is ascending classorder.
        For n As Integer = 1 To 11
            Sql("insert into class (classname, classorder) values ('类" & n & "', " & (20 - n) & ")")
        Next
        ' 店A has isfixed 1, classid '2,3' and youpai 1, and its shoulu_text holds two image
        ' anchors whose alt texts are the product names searched later. 店B has classid '3' and
        ' empty shoulu_text. 店C has show 0 and appears in none of the lists the tests check.
        Sql("insert into link (sitename, hostname, linkqq, isfixed, classid, youpai, shoulu_text, delyn, isverify, show) values " &
            "('店A', 'http://shopa.yupoo.com/', '1001', 1, '2,3', 1, '<a href=""/p/1/""><img src=""http://photo.yupoo.com/shopa/1/s.jpg"" alt=""登月 2代 粉红"" /></a><a href=""/p/2/""><img src=""http://photo.yupoo.com/shopa/2/s.jpg"" alt=""登月 蓝"" /></a>', 1, 1, 1)," &
            "('店B', 'http://shopb.yupoo.com/', '1002', 0, '3', 0, '', 1, 1, 1)," &
            "('店C', 'http://shopc.yupoo.com/', '1003', 0, '3', 1, '', 1, 1, 0)")
    End Sub

    ''' <summary>
    ''' Keeps the panel's control-collection order, so the assertions also check the order in which
    ''' the form added the links.
    ''' </summary>
    Private Shared Function Links(ByVal panel As Control) As List(Of LinkLabel)
        Return panel.Controls.OfType(Of LinkLabel)().ToList()
    End Function

    <Fact>
    Sub StartUpBuildsCategoriesAndListsSuppliers()
        Suppliers()
        Dim form As Cjyp.FormDYP = StartFormDYP()
        ' Run executes on the window thread and returns only after the action and pending messages
        ' are done, so assertions inside see the finished layout.
        Run(Sub()
                form.Show()
                ' The category row is picked out as the link labels at Top 66 and sorted by Left,
                ' so the assertion checks left-to-right order rather than creation order.
                Dim cats As List(Of LinkLabel) = form.Controls.OfType(Of LinkLabel)().Where(Function(l) l.Top = 66).OrderBy(Function(l) l.Left).ToList()
                Assert.Equal({"全部", "类11", "类10", "类9", "类8", "类7", "类6", "类5", "类4", "类3", "类2"}, cats.Select(Function(l) l.Text))
                ' Laid out as designed (6x12 font), inside the window, and the links' names fit their height.
                Assert.Equal(New SizeF(6, 12), form.CurrentAutoScaleDimensions)
                For Each c As Control In form.Controls
                    ' The control's Name is the failure message, so a failing check names the
                    ' control that lies outside the client area.
                    If c.Visible Then Assert.True(form.ClientRectangle.Contains(c.Bounds), c.Name)
                Next
                ' A label fits when its text, measured in the label's own font, is no taller than
                ' the label.
                Dim fits As Predicate(Of LinkLabel) = Function(l) TextRenderer.MeasureText(l.Text, l.Font).Height <= l.Height
                Assert.True(cats.TrueForAll(fits))
                ' The 类3 label is passed as sender. Both A (classid '2,3') and B ('3') are listed,
                ' while C, also '3', is not.
                CallPrivate(form, "catclick", cats.First(Function(l) l.Text = "类3"), EventArgs.Empty)
                Assert.Equal({"店A", "店B"}, Links(form.Panel1).Select(Function(l) l.Text))
                Assert.True(Links(form.Panel1).TrueForAll(fits))
                ' The two expected colours follow the two differing rows: A has isfixed 1 and
                ' youpai 1, and B has 0 for both.
                Assert.Equal({Color.Green, Color.Black}, Links(form.Panel1).Select(Function(l) l.LinkColor))
                CallPrivate(form, "catclick", cats.First(Function(l) l.Text = "类2"), EventArgs.Empty)
                ' Only A's classid '2,3' includes 2.
                Assert.Equal({"店A"}, Links(form.Panel1).Select(Function(l) l.Text))
                CallPrivate(form, "catclickall", cats(0), EventArgs.Empty)
                Assert.True(form.Panel4all.Visible)
                Assert.Equal({"店A", "店B"}, Links(form.Panel4all).Select(Function(l) l.Text))
                ' Hovering over the first picture in the all-suppliers panel fills the detail
                ' panel with A's name, host, and linkqq value under its prefix, in that order.
                CallPrivate(form, "WhoShowHover", form.Panel4all.Controls.OfType(Of PictureBox)().First(), EventArgs.Empty)
                Assert.Equal({"店A", "http://shopa.yupoo.com/", "QQ:1001"}, form.Panel3showdetail.Controls.Cast(Of Control)().Select(Function(c) c.Text))
            End Sub)
    End Sub

    <Fact>
    Sub StartUpWithTheDatabaseDownSaysSoAndRefreshesSqlip()
        Dim form As Cjyp.FormDYP = StartFormDYP(prepare:=Sub(folder)
                                                             Dim caiji As New YupooCrawler.AlbumCollector
                                                             caiji.createXML(Path.Combine(folder, "config.xml"), folder & "/downalbum/")
                                                             caiji.editone(Path.Combine(folder, "config.xml"), "Config", "sqlip", "127.0.0.2")
                                                         End Sub)
        ' Exactly one message box is expected: the failure to fetch suppliers.
        Assert.Equal({"链接异常[获取商家功能]错误，修复完毕"}, Run(Sub() form.Show()))
        Assert.Equal("127.0.0.1", CStr(form.caiji.GetreadonlyXMl(form.pathstr, "sqlip")))
    End Sub

    <Fact>
    Sub FavouritesAreAddedListedAndRemoved()
        Suppliers()
        Dim form As Cjyp.FormDYP = StartFormDYP()
        Run(Sub() form.Show())
        ' plus is filled inside the next Run. Run blocks until its action finishes, so plus is set
        ' before it is used below.
        Dim plus As PictureBox = Nothing
        Run(Sub()
                CallPrivate(form, "catclickall", form.Controls.OfType(Of LinkLabel)().First(Function(l) l.Text = "全部"), EventArgs.Empty)
                plus = form.Panel4all.Controls.OfType(Of PictureBox)().First()
            End Sub)
        ' Each click runs in its own Run, so the message text of each add can be checked
        ' separately; the second add of the same supplier is refused.
        Assert.Equal({"收藏成功"}, Run(Sub() CallPrivate(form, "addclick", plus, EventArgs.Empty)))
        Assert.Equal({"已经收藏过了"}, Run(Sub() CallPrivate(form, "addclick", plus, EventArgs.Empty)))
        Assert.Equal({"收藏成功"}, Run(Sub()
                                       ' PictureBox1_Click opens the default FormFavorite
                                       ' instance, and its Button1 saves a supplier typed in by
                                       ' hand.
                                       CallPrivate(form, "PictureBox1_Click", form.PictureBox1, EventArgs.Empty)
                                       Dim fav As Cjyp.FormFavorite = Cjyp.My.MyProject.Forms.FormFavorite
                                       fav.TextBox1.Text = "手加店"
                                       fav.TextBox2.Text = "http://shopd.yupoo.com/"
                                       fav.TextBox3.Text = "1004"
                                       CallPrivate(fav, "Button1_Click", fav.Button1, EventArgs.Empty)
                                   End Sub))
        Run(Sub()
                CallPrivate(form, "favorite_Click", form.favorite, EventArgs.Empty)
                Assert.Equal({"店A", "手加店"}, Links(form.Panel1).Select(Function(l) l.Text))
                ' The hand-added link carries its address in Tag.
                Assert.Equal("http://shopd.yupoo.com/", Links(form.Panel1)(1).Tag)
                ' Removing through the first picture in Panel1 drops A, leaving only the
                ' hand-added entry.
                CallPrivate(form, "subclick", form.Panel1.Controls.OfType(Of PictureBox)().First(), EventArgs.Empty)
                Assert.Equal({"手加店"}, Links(form.Panel1).Select(Function(l) l.Text))
            End Sub)
    End Sub

    <Fact>
    Sub ShopSearchListsMatchesAndLogsTheSearch()
        Suppliers()
        Dim form As Cjyp.FormDYP = StartFormDYP()
        Run(Sub()
                form.Show()
                form.TextBox1.Text = "店"
                ' "店" matches A and B but not the hidden C; each match gives two links, the name
                ' and the host.
                form.GetShop()
                Assert.Equal({"店A", "http://shopa.yupoo.com/", "店B", "http://shopb.yupoo.com/"}, Links(form.Panel1).Select(Function(l) l.Text))
            End Sub)
        Assert.Equal({"对不起，没有您要找的店家"}, Run(Sub()
                                                  form.TextBox1.Text = "没有的店"
                                                  form.GetShop()
                                              End Sub))
        ' In shop search mode too, the name typed is the one searched and logged.
        Run(Sub()
                ' This switches to shop mode before searching again.
                form.RadioButton1.Checked = True
                form.TextBox1.Text = "店B"
                form.GetShop()
                Assert.Equal({"店B", "http://shopb.yupoo.com/"}, Links(form.Panel1).Select(Function(l) l.Text))
            End Sub)
        Dim rows As DataTable = Sql("select searchname, yesorno from search order by id")
        ' Each GetShop call logs one row, with yesorno 1 when something was found and 0 when
        ' nothing was.
        Assert.Equal({"店|1", "没有的店|0", "店B|1"}, rows.Rows.Cast(Of DataRow)().Select(Function(r) r(0) & "|" & r(1)))
    End Sub

    <Fact>
    Sub ProductSearchFindsWordsInOrderAndQuickSearchCaches()
        Suppliers()
        Dim form As Cjyp.FormDYP = StartFormDYP()
        Run(Sub() form.Show())
        ' A hit shows the product's alt text and its supplier in brackets, and the picture loads
        ' the first image's src.
        Dim found As Action = Sub()
                                  Assert.Equal({"登月 2代 粉红", "[店A]"}, Links(form.Panel1).Select(Function(l) l.Text))
                                  Assert.Equal("http://photo.yupoo.com/shopa/1/s.jpg", form.Panel1.Controls.OfType(Of PictureBox)().First().ImageLocation)
                              End Sub
        Dim texts As List(Of String) = Run(Sub()
                                               form.TextBox1.Text = "登月 粉红"
                                               form.GetProduct()
                                               found()
                                           End Sub)
        Assert.Single(texts)
        ' "登月 粉红" matches "登月 2代 粉红" only; "登月 蓝" lacks 粉红. One message reports the count.
        Assert.EndsWith("商品匹配：1件", texts(0))
        ' These are the same words in reverse order, so nothing matches.
        Assert.Equal({"对不起，没有您要查询的内容"}, Run(Sub()
                                                   form.TextBox1.Text = "粉红 2代"
                                                   form.GetProduct()
                                               End Sub))
        Run(Sub()
                form.RadioButton2.Checked = True
                form.TextBox1.Text = "登月 粉红"
                ' The quick search with RadioButton2 checked gives the same hit as GetProduct.
                form.GetQuickProduct()
                found()
            End Sub)
        ' A bracket in the words is a character to find, not a pattern.
        texts = Run(Sub()
                        form.TextBox1.Text = "粉红("
                        form.GetQuickProduct()
                    End Sub)
        Assert.Single(texts)
        ' No exception is raised, and the count message reports zero matches.
        Assert.EndsWith("商品匹配：0件", texts(0))
        ' The rows were read on the first call; a supplier removed since is still searched.
        Sql("delete from link")
        Run(Sub()
                form.TextBox1.Text = "登月 粉红"
                form.GetQuickProduct()
                found()
            End Sub)
        ' A supplier with no QQ fails the search; the connection is closed again for the next one.
        Sql("insert into link (sitename, linkqq, youpai, shoulu_text, delyn, isverify, show) values ('店D', null, 1, '<a href=""/p/4/""><img alt=""登月 黑"" /></a>', 1, 1, 1)")
        ' Only the error message is shown, not a match count.
        Assert.Equal({"错误：请反馈错误信息"}, Run(Sub()
                                                form.TextBox1.Text = "登月 黑"
                                                form.GetProduct()
                                            End Sub))
        ' "没有" matches nothing, not even 店D's "登月 黑", so the normal no-match message appears.
        Assert.Equal({"对不起，没有您要查询的内容"}, Run(Sub()
                                                   form.TextBox1.Text = "没有"
                                                   form.GetProduct()
                                               End Sub))
    End Sub

    <Fact>
    Sub ErrorReportLandsInTableError()
        ' Only the error table is cleared, so exactly one row exists after the report.
        Sql("truncate error restart identity")
        Dim form As Cjyp.FormDYP = StartFormDYP()
        Assert.Equal({"提交成功"}, Run(Sub()
                                       form.Show()
                                       ' LinkLabel1_LinkClicked is called with Nothing as event
                                       ' args and opens the default FormErorr instance.
                                       CallPrivate(form, "LinkLabel1_LinkClicked", form.LinkLabel1, Nothing)
                                       Dim report As Cjyp.FormErorr = Cjyp.My.MyProject.Forms.FormErorr
                                       report.TextBox1.Text = "下载失败"
                                       report.TextBox2.Text = "第三张图没有下载"
                                       report.TextBox3.Text = "13800000000"
                                       CallPrivate(report, "Button1_Click", report.Button1, EventArgs.Empty)
                                   End Sub))
        Dim rows As DataTable = Sql("select title, content, mobile from error")
        ' The title, content and mobile fields land in their own columns, in that order.
        Assert.Equal({"下载失败", "第三张图没有下载", "13800000000"}, rows.Rows(0).ItemArray.Select(Function(v) CStr(v)))
    End Sub
End Class
