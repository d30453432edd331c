' Scrapes album listing and album pages of the photo site named in the code, using regular
' expressions over raw HTML fetched by Getpagehtml. Per-album values (titles, story links, image
' URLs, image counts) go to a caller-supplied form object through its late-bound qtitlestr,
' qlinkstr, qimgstr and qimgnumstr array properties. Each of those arrays is sized from an uparr
' bound that the caller passes, and that bound must cover every match. Many results travel as
' strings joined with "@" and are split again by other methods, as GetOtherPage hands pages to
' GetAllImg. The class also builds and edits an XML settings file, reads one remote value by tag
' name, makes file names, draws picture and text marks onto bitmaps, and splits a total count into
' batches.
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Text.RegularExpressions


Public Class AlbumCollector
    Public ConnStr As String = "provider=sqloledb;data source=[@sqlip@],1433;User ID=<user>;pwd=<password>;Initial Catalog=<database>"
    Public ConnAccess As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=data/bbsgood_speed.mdb"
#Region "google"

    ''' <summary>
    ''' Gathers each &lt;h4&gt;...&lt;/h4&gt; element, tags included, in page order and joins them
    ''' with "@", so two headings give "&lt;h4&gt;A&lt;/h4&gt;@&lt;h4&gt;B&lt;/h4&gt;". Because "."
    ''' stops at line breaks, a heading split across lines is not matched. Empty input returns "",
    ''' while input with no heading returns Nothing because setst is never assigned.
    ''' </summary>
    Public Function geth4(ByVal Strmm) 'string
        Dim setst As String = Nothing
        If Strmm <> "" Then
            Dim assreg As Regex = New Regex("<h4>(.*?)<\/h4>")
            Dim matches As MatchCollection = assreg.Matches(Strmm)
            For Each m As Match In matches
                setst = setst & m.Value & "@"
            Next
            assreg = Nothing
            If setst <> "" Then
                ' Removes the "@" added after the last heading, so a split on "@" gives exactly
                ' one item per heading, which is the same count GetAlbumNum returns.
                setst = Left(setst, Len(setst) - 1)
            End If
        Else
            setst = ""
        End If
        Return setst
    End Function

    ''' <summary>
    ''' Empty input and anything CheckUrl rejects give "" without a request. Otherwise the body is
    ''' read as UTF-8 whatever charset the server declares. Errors from GetResponse, such as an HTTP
    ''' error status, reach the caller as a WebException, and ReaderSxml is the only method in this
    ''' class that catches it.
    ''' </summary>
    Public Function Getpagehtml(ByVal url) 'string
        If url <> "" Then
            If CheckUrl(url) = True Then
                Dim uri As New System.Uri(url)
                Dim request As System.Net.HttpWebRequest = Net.WebRequest.Create(uri)
                request.Method = "GET"
                Using response As Net.HttpWebResponse = request.GetResponse
                    request.KeepAlive = False
                    Dim reader As StreamReader = New StreamReader(response.GetResponseStream, System.Text.Encoding.UTF8)
                    Return reader.ReadToEnd
                End Using
            Else
                Return ""
            End If
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Keeps only the last block between the CONTENT and END CONTENT comment markers, since each
    ''' match overwrites setst. It then deletes every "@" in that block, because "@" separates the
    ''' items in the strings the other methods build.
    ''' </summary>
    Public Function getcontent(ByVal Str)
        Dim setst As String = Nothing
        If Str <> "" Then
            Dim assreg As Regex = New Regex("<!-- CONTENT -->[\s\S]*?<!-- END CONTENT -->")
            Dim matches As MatchCollection = assreg.Matches(Str)
            For Each m As Match In matches
                setst = m.Value
            Next
            assreg = Nothing
            setst = Replace(setst, "@", "")
        Else
            setst = ""
        End If
        Return setst
    End Function

    ''' <summary>
    ''' imgs has uparr+1 slots, so uparr must be at least the number of matches minus one or the loop
    ''' raises IndexOutOfRangeException.
    ''' </summary>
    Public Sub getsmallimg(ByVal objform As Object, ByVal Str As String, ByVal uparr As Integer)
        '上下页面内容，提取图片地址
        Dim unlocked As String = Replace(Str, "http://v.yupoo.com/img/icon_lock.gif", "")
        ' i counts the stored URLs and indexes imgs; with uparr 9 and six matches, slots 6 to 9
        ' stay Nothing.
        Dim i As Integer = 0
        Dim imgs(uparr) As String
        ' Matches absolute gif, jpg or png URLs on the v and photo subdomains, stopping lazily at
        ' the first such extension followed by a word boundary. The lock icon URL was cut out
        ' beforehand because it would match this pattern and be taken as a photo.
        Dim assreg As Regex = New Regex("http:\/\/(v|photo).yupoo.com\/.+?\.(gif|jpg|png)\b")
        Dim matches As MatchCollection = assreg.Matches(unlocked)
        For Each m As Match In matches
            imgs(i) = m.Value
            i = i + 1
        Next
        assreg = Nothing
        ' This is a late-bound assignment: objform must expose a settable qimgstr that accepts a
        ' String array, or a MissingMemberException is raised at run time.
        objform.qimgstr = imgs
    End Sub

    Public Function geturlhome(ByVal str)
        Dim arr() As String = str.Split(New Char() {"/"c})
        If arr.GetUpperBound(0) = 2 Then
            Return str
        Else
            Return arr(0) & "//" & arr(2)
        End If
    End Function

    ''' <summary>
    ''' Builds one story-view link per href, first using geth4 to narrow the page to its headings so
    ''' that anchors elsewhere are ignored. links must have room for every href match. When geth4
    ''' finds nothing, qlinkstr on objform keeps whatever it held before instead of being cleared.
    ''' </summary>
    Public Sub getdetaillink(ByVal objform As Object, ByVal Str As String, ByVal homeurl As String, ByVal uparr As Integer)
        '活的网页连接地址
        Dim i As Integer = 0
        Dim links() As String = New String(uparr) {}
        Dim getstr As String = geth4(Str)
        Dim setst As String
        Dim getlinkstr As String = ""
        If getstr <> "" Then
            ' Matches from "href=" lazily up to the first double quote whose next character is not
            ' a word character (the \B after a non-word quote). In href="/photos/a/"> that is the
            ' closing quote, because ">" follows it.
            Dim assreg As Regex = New Regex("href=.+?(\"")\B")
            Dim matches As MatchCollection = assreg.Matches(getstr)
            For Each m As Match In matches
                ' Stripping "href", "=" and the quotes leaves the bare URL, so href="/photos/a/"
                ' becomes /photos/a/.
                setst = Replace(Replace(Replace(m.Value, "href", ""), "=", ""), """", "")
                If InStr(setst, homeurl) Then
                    links(i) = setst & "?style=story"
                Else
                    links(i) = homeurl & setst & "?style=story"
                End If
                i = i + 1
            Next
            objform.qlinkstr = links
            assreg = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Applies the getdetaillink href rules to every link in Str but returns only the last one
    ''' processed, or Nothing when Str has no href. searchkeyfunc passes it a single matched
    ''' heading.
    ''' </summary>
    Public Function getsearlink(ByVal Str As String, ByVal homeurl As String)
        Dim setst As String = Nothing
        Dim assreg As Regex = New Regex("href=.+?(\"")\B")
        Dim matches As MatchCollection = assreg.Matches(Str)
        For Each m As Match In matches
            setst = Replace(Replace(Replace(m.Value, "href", ""), "=", ""), """", "")
            If InStr(setst, homeurl) <> 0 Then
                setst = setst & "?style=story"
            Else
                setst = homeurl & setst & "?style=story"
            End If
        Next
        Return setst
    End Function

    ''' <summary>
    ''' Deletes every &lt;...&gt; run that fits on one line and keeps the text between tags, so
    ''' "&lt;b&gt;12&lt;/b&gt;" gives "12". Replace removes all matches in one pass, which means
    ''' later loop iterations find nothing more.
    ''' </summary>
    Public Function RemoveHTML(ByVal strText)
        Dim assreg As Regex = New Regex("<.+?>")
        Dim matches As MatchCollection = assreg.Matches(strText)
        For Each m As Match In matches
            strText = assreg.Replace(strText, "")
        Next
        assreg = Nothing
        Return strText
    End Function

    ''' <summary>
    ''' Removes opening and closing anchor tags, with or without attributes, and keeps the link
    ''' text: "&lt;a href="x"&gt;Sea&lt;/a&gt;" gives "Sea". The [^&lt;&gt;]* keeps a match from
    ''' running on into the next tag.
    ''' </summary>
    Public Function Removea(ByVal stra)
        Dim assreg As Regex = New Regex("<(\/){0,1}a[^<>]*>")
        Dim matches As MatchCollection = assreg.Matches(stra)
        For Each m As Match In matches
            stra = assreg.Replace(stra, "")
        Next
        assreg = Nothing
        Return stra
    End Function

    ''' <summary>
    ''' Works like Removea but for h4 tags. GetTitle and searchkeyfunc call it before Removea to
    ''' reduce a heading to its plain text.
    ''' </summary>
    Public Function Removeh4(ByVal strh)
        Dim assreg As Regex = New Regex("<(\/){0,1}h4[^<>]*>")
        Dim matches As MatchCollection = assreg.Matches(strh)
        For Each m As Match In matches
            strh = assreg.Replace(strh, "")
        Next
        assreg = Nothing
        Return strh
    End Function

    ''' <summary>
    ''' titles must have room for every heading title, as in getsmallimg.
    ''' </summary>
    Public Sub GetTitle(ByVal objform As Object, ByVal Str As String, ByVal uparr As Integer)
        Dim titles(uparr) As String
        Dim i As Integer
        Dim setst As String = geth4(Str)
        If setst <> "" Then
            ' Tags are stripped from the "@"-joined headings and the result is split on "@",
            ' giving one title per heading. "<h4><a href="x">Sea</a></h4>@<h4><a
            ' href="y">Sky</a></h4>" gives {"Sea", "Sky"}. A title that itself contains "@"
            ' becomes two entries and moves every later title one slot along.
            Dim arr() As String = Removea(Removeh4(setst)).Split("@")
            For i = 0 To arr.GetUpperBound(0)
                titles(i) = arr(i)
            Next
        End If
        ' Assigned even when no heading was found, in which case every slot is Nothing.
        objform.qtitlestr = titles
    End Sub

    ''' <summary>
    ''' Reads the per-album image counts. The v host wraps them in &lt;b&gt;, the other layout in
    ''' &lt;strong&gt;, and the tags are removed so each slot holds the bare text. The values stay
    ''' strings: GetTotalImgNum later sums them with CInt, so each must parse as a number, while
    ''' slots left as Nothing convert to 0.
    ''' </summary>
    Public Sub getimgnum(ByVal objform As Object, ByVal str As String, ByVal homeurl As String, ByVal uparr As Integer)
        Dim i As Integer = 0
        Dim nums(uparr) As String
        Dim strpattern As String
        If homeurl = "http://v.yupoo.com" Then
            strpattern = "<b>(.*?)<\/b>"
        Else
            strpattern = "<strong>(.*?)<\/strong>"
        End If

        Dim assreg As Regex = New Regex(strpattern)
        Dim matches As MatchCollection = assreg.Matches(str)
        For Each m As Match In matches
            nums(i) = RemoveHTML(m.Value)
            i = i + 1
        Next
        assreg = Nothing
        objform.qimgnumstr = nums
    End Sub

    ''' <summary>
    ''' Counts headings with the same pattern geth4 uses, so for non-empty input the result equals
    ''' the number of "@"-separated items from geth4. GetTitle therefore needs an uparr of at least
    ''' this count minus one.
    ''' </summary>
    Public Function GetAlbumNum(ByVal Strnn)
        Dim i As Integer = 0
        If Strnn <> "" Then
            Dim assreg As Regex = New Regex("<h4>(.*?)<\/h4>")
            Dim matches As MatchCollection = assreg.Matches(Strnn)
            For Each m As Match In matches
                i = i + 1
            Next
            assreg = Nothing
        Else
            i = 0
        End If
        Return i
    End Function

    ''' <summary>
    ''' Collects the album's other page URLs from its pager block and returns them after inurl, all
    ''' joined with "@", which is the form GetAllImg splits. When the page has no pager block, or
    ''' the block holds no /photos/ link, inurl alone comes back.
    ''' </summary>
    Function GetOtherPage(ByVal inurl, ByVal homeurl)
        Dim htmlstr As String = Getpagehtml(inurl)
        Dim otherpageacc As String = Nothing
        Dim otherpagestr As String = Nothing
        ' The closing </div> must start a line right after a CRLF, and every line inside the block
        ' must end in CRLF. Pages that break lines with a bare LF give no match, so only inurl is
        ' returned.
        Dim assreg As Regex = New Regex("<div class=""pages"">(.*\r\n)*<\/div>")
        Dim matches As MatchCollection = assreg.Matches(htmlstr)
        For Each m As Match In matches
            otherpagestr = m.Value
        Next
        assreg = Nothing
        If otherpagestr <> "" Then
            Dim linklist As String = Nothing
            ' Each match runs from "/photos/" to the next double quote. The quote is removed
            ' before "@" is appended, so linklist always ends in "@".
            Dim assreg2 As Regex = New Regex("\/photos\/.*?""")
            Dim matches2 As MatchCollection = assreg2.Matches(otherpagestr)
            For Each m2 As Match In matches2
                linklist = linklist & Replace(m2.Value, """", "") & "@"
            Next
            assreg2 = Nothing
            If linklist <> "" Then
                Dim links() As String = linklist.Split("@")
                Dim lastIndex As Integer = links.GetUpperBound(0)
                If lastIndex <> 0 Then
                    ' Since linklist ends with "@", the split leaves an empty last element, and
                    ' the loop stops two short of the end, dropping that empty element and the
                    ' last real link. With {"/photos/a", "/photos/b", "/photos/c", ""}, lastIndex
                    ' is 3 and k runs 0 to 1, giving homeurl plus "/photos/a", then "@", then
                    ' homeurl plus "/photos/b". No "@" follows the last kept item.
                    For k As Integer = 0 To lastIndex - 2
                        If k = lastIndex - 2 Then
                            otherpageacc = otherpageacc & (homeurl & links(k))
                        Else
                            otherpageacc = otherpageacc & (homeurl & links(k)) & "@"
                        End If
                    Next
                Else
                    otherpageacc = links(lastIndex)
                End If

                Return inurl & "@" & otherpageacc
            Else
                Return inurl
            End If
        Else
            Return inurl
        End If
    End Function

    ''' <summary>
    ''' Fetches one album page and returns the concatenated &lt;img&gt; tags from its photo area. An
    ''' empty URL or an empty page returns a Chinese status message in place of tags, and GetAllImg
    ''' appends that message to its result like any other page's output.
    ''' </summary>
    Public Function GetOnlyPageImg(ByVal weburl, ByVal homeurl)
        Dim imghtml As String = Nothing
        Dim htmlstr As String = Nothing
        If weburl <> "" Then
            htmlstr = Getpagehtml(weburl)
            ' A page showing the password-entry heading only raises a message box; the method then
            ' goes on processing that page.
            If InStr(htmlstr, "<h2>请输入访问密码</h2>") > 0 Then
                MsgBox("相册被加密")
            End If
            If htmlstr <> "" Then
                Dim strt As String
                ' The v host lays photos out in a table, while the other layout uses story-item
                ' divs that end before an inline script. When there are several matches, only the
                ' last one is kept.
                If homeurl = "http://v.yupoo.com" Then
                    strt = "<table[^>]*>[\s\S]*?<\/table>"
                Else
                    strt = "<div class=""story-item clearfix"">[\s\S]*?<script type=""text\/javascript"">"
                End If
                Dim assreg As Regex = New Regex(strt)
                Dim matches As MatchCollection = assreg.Matches(htmlstr)
                For Each m As Match In matches
                    imghtml = m.Value
                Next
                assreg = Nothing
                ' GetImgLink gets Nothing here when no container matched, and returns "" for it.
                imghtml = GetImgLink(imghtml)
            Else
                imghtml = "采集页面内容为空"
            End If
        Else
            imghtml = "采集页面链接为空"
        End If
        Return imghtml
    End Function

    Public Function GetImgLink(ByVal cont)
        Dim imgtags As String = ""
        If cont <> "" Then
            ' Each match is a whole <img> tag on a single line with a src attribute. The tags are
            ' concatenated with no separator, so two tags give "<img ...><img ...>".
            Dim assreg As Regex = New Regex("<img [^<]*src=""(.*)""[^>]*>")
            Dim matches As MatchCollection = assreg.Matches(cont)
            For Each m As Match In matches
                imgtags = imgtags & m.Value
            Next
            assreg = Nothing
        Else
            imgtags = ""
        End If
        Return imgtags
    End Function

    ''' <summary>
    ''' Splits the "@"-joined list from GetOtherPage and concatenates the GetOnlyPageImg output page
    ''' by page, in list order. A single URL without "@" is fetched directly. An empty item, such as
    ''' one left by a trailing "@", adds GetOnlyPageImg's empty-link message.
    ''' </summary>
    Function GetAllImg(ByVal allurl, ByVal homeurl)
        Dim imgstr As String = ""
        If InStr(allurl, "@") Then
            Dim arr() As String = allurl.Split(New Char() {"@"c})
            Dim i As Integer
            For i = 0 To arr.GetUpperBound(0)
                imgstr = imgstr & GetOnlyPageImg(arr(i), homeurl)
            Next
        Else
            imgstr = GetOnlyPageImg(allurl, homeurl)
        End If
        Return imgstr
    End Function

    ''' <summary>
    ''' Overwrites inpath, since append is False, with text encoded as UTF-16 little-endian;
    ''' StreamWriter writes the byte-order mark first.
    ''' </summary>
    Public Sub savepath(ByVal inpath As String, ByVal text As String)
        Dim sw As New StreamWriter(inpath, False, System.Text.Encoding.Unicode)
        sw.Write(text)
        sw.Close()
        sw = Nothing
    End Sub

    Public Function getfilename(ByVal filename, ByVal site)
        Dim fileEnd As String = InStrRev(filename, ".")
        Dim rutst As String
        If fileEnd > 0 Then
            Select Case site
                Case 0
                    Dim strs As String = InStrRev(filename, "/")
                    rutst = Mid(filename, strs + 1, fileEnd - strs - 1)
                Case 1
                    rutst = Mid(filename, fileEnd + 1)
                Case 2
                    Dim strs As String = InStrRev(filename, "/")
                    rutst = Mid(filename, 1, strs)
                Case Else
                    rutst = ""
            End Select
        Else
            rutst = ""
        End If
        Return rutst
    End Function

#End Region

    ''' <summary>
    ''' Makes a file or folder name. Case 1 gives suffix_NNN with NNN random from 100 to 999; case 2
    ''' and the default give a timestamp plus NNN; case 3 gives the bare timestamp. Case 4 expects
    ''' "name@number" and gives name_ plus the number padded by getbackstr, so "pic@7" gives
    ''' "pic_0007". In case 4, a suffix without "@" raises IndexOutOfRangeException at g(1).
    ''' </summary>
    Public Function creatnewname(ByVal dimname As Integer, ByVal suffix As String)
        Dim i As Integer
        ' Randomize reseeds from the system timer on every call; Int(900 * Rnd()) + 100 then falls
        ' between 100 and 999.
        Randomize()
        Select Case dimname
            Case 1
                i = Int(900 * Rnd()) + 100
                Return suffix & "_" & i
            Case 2
                i = Int(900 * Rnd()) + 100
                ' The timestamp joins the two-digit year, month, day, hour, minute and second
                ' without zero padding. Its length therefore varies, and different moments can
                ' give the same digits: 1 followed by 12 and 11 followed by 2 both read "112".
                Return Microsoft.VisualBasic.Right(DateAndTime.Year(Now()), 2) & Month(Now()) & Day(Now()) _
                & Hour(Now()) & Minute(Now()) & Second(Now()) & i
            Case 3
                Return Microsoft.VisualBasic.Right(DateAndTime.Year(Now()), 2) & Month(Now()) & Day(Now()) _
                & Hour(Now()) & Minute(Now()) & Second(Now())
            Case 4
                Dim g() As String = suffix.Split("@")
                Return g(0) & "_" & getbackstr(g(1))
            Case Else
                i = Int(900 * Rnd()) + 100
                Return Microsoft.VisualBasic.Right(DateAndTime.Year(Now()), 2) & Month(Now()) & Day(Now()) _
        & Hour(Now()) & Minute(Now()) & Second(Now()) & i
        End Select
    End Function

    ''' <summary>
    ''' Left-pads a number string to four characters: "7" gives "0007", "123" gives "0123" and
    ''' "1234" stays as it is. An empty string reaches Case Else and, like anything longer than four
    ''' characters, is replaced by a random number from 1000 to 9999, which becomes a String on
    ''' assignment.
    ''' </summary>
    Public Function getbackstr(ByVal postfix As String)
        Dim strback As String
        If postfix.Length <= 4 Then
            Select Case postfix.Length
                Case 1
                    strback = "000" & postfix
                Case 2
                    strback = "00" & postfix
                Case 3
                    strback = "0" & postfix
                Case 4
                    strback = postfix
                Case Else
                    Randomize()
                    strback = Int(9000 * Rnd()) + 1000
            End Select
        Else
            Randomize()
            strback = Int(9000 * Rnd()) + 1000
        End If
        Return strback
    End Function

    ''' <summary>
    ''' Names a download folder from the album page's &lt;title&gt;. The title is split on "_" for
    ''' the v host or on "-" otherwise, the last two parts are dropped, and the rest are trimmed,
    ''' rejoined with "_" and sanitized. "Summer Trip_Album_Site" has three parts, so the loop runs
    ''' only for i = 0 and the result is "Summer Trip". An empty URL, an empty page or a page
    ''' without a title falls back to a timestamp name from creatnewname(2, "").
    ''' </summary>
    Public Function GetShowTitle(ByVal firsturl, ByVal homeurl)
        If firsturl <> "" Then
            Dim urlpage As String = Getpagehtml(firsturl)
            If urlpage <> "" Then
                Dim strn As String = Nothing
                Dim namestr1 As String = Nothing
                Dim assreg As Regex = New Regex("<title>(.*?)<\/title>")
                Dim matches As MatchCollection = assreg.Matches(urlpage)
                For Each m As Match In matches
                    strn = m.Value
                Next
                assreg = Nothing
                If strn <> "" Then
                    strn = Replace(strn, "<title>", "")
                    strn = Replace(strn, "</title>", "")
                    Dim ii As Integer
                    Dim i As Integer
                    Dim parts() As String
                    If homeurl = "http://v.yupoo.com" Then
                        ii = 2
                        parts = strn.Split("_")
                    Else
                        ii = 2
                        parts = strn.Split("-")
                    End If
                    For i = 0 To parts.GetUpperBound(0) - ii
                        If i = 0 Then
                            namestr1 = Trim(parts(i))
                        Else
                            namestr1 = namestr1 & "_" & Trim(parts(i))
                        End If
                    Next
                    Return SanitizeFileName(namestr1)
                Else
                    Return creatnewname(2, "")
                End If
            Else
                Return creatnewname(2, "")
            End If
        Else
            Return creatnewname(2, "")
        End If
    End Function

    ''' <summary>
    ''' Tests whether b equals one of the comma-separated items of a after each item is trimmed; b
    ''' itself is not trimmed. "x, y,z" with b "y" gives True, and with b " y" gives False. If
    ''' either argument is empty, the result is False.
    ''' </summary>
    Public Function checkin(ByVal a As String, ByVal b As String)
        Dim found As Boolean = False
        If (a <> "") Then
            If (b <> "") Then
                Dim items() As String
                items = a.Split(",")
                Dim lastIndex As Integer
                lastIndex = items.GetUpperBound(0)
                Dim j As Integer
                For j = 0 To lastIndex
                    If Trim(items(j)) = b Then
                        found = True
                        Exit For
                    End If
                Next
            Else
                found = False
            End If
        Else
            found = False
        End If
        Return found
    End Function

    Public Function CheckUrl(ByVal url As String) As Boolean
        Dim strreg As String = "^http(s)?:\/\/([\w-]+\.)+[\w-]+(\/[\w- .\/?%&=]*)?"
        Dim reg As Regex = New Regex(strreg)
        Dim m As Match = reg.Match(url)
        Return m.Success
    End Function

    Public Function ChkAblumUrl(ByVal inurl As String) As Boolean
        If CheckUrl(inurl) = True Then
            If InStr(inurl, "v.yupoo.com") <> 0 Or InStr(inurl, "www.yupoo.com") <> 0 Then
                Dim arr() As String = inurl.Split("/")
                Dim lastIndex As Integer = arr.GetUpperBound(0)
                ' AndAlso prevents arr(5) from being read when the URL has fewer than six parts.
                If lastIndex >= 5 AndAlso arr(5) = "albums" Then
                    If lastIndex = 7 Then
                        Return True
                    Else
                        If InStr(arr(lastIndex), "?style=") <> 0 Then
                            Return True
                        Else
                            Return False
                        End If
                    End If
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns True unless the URL already asks for the story view; ChangeAblumUrl makes the
    ''' change.
    ''' </summary>
    Public Function IsNeedChangeAblumUrl(ByVal chkurl As String) As Boolean
        If InStr(chkurl, "?style=story") <> 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' A URL that already carries "?style=" has "thumbnail" and "detail" replaced by "story"
    ''' wherever they appear, so "...?style=thumbnail" becomes "...?style=story". A URL with no
    ''' style gets "?style=story" appended.
    ''' </summary>
    Public Function ChangeAblumUrl(ByVal oldurl As String) As String
        Dim newstr As String = Nothing
        If InStr(oldurl, "?style=") <> 0 Then
            newstr = Replace(Replace(oldurl, "thumbnail", "story"), "detail", "story")
        Else
            newstr = oldurl & "?style=story"
        End If
        Return newstr
    End Function

    ''' <summary>
    ''' A plain substring test: the result is True when checkhosturl appears anywhere in inputurl,
    ''' not only in its host part.
    ''' </summary>
    Public Function ChkhostUrl(ByVal inputurl As String, ByVal checkhosturl As String) As Boolean
        If InStr(inputurl, checkhosturl) <> 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Turns an album-related URL into the user's albums list on a main host, or returns a Chinese
    ''' error message string; callers can tell the two apart only by content, for example with
    ''' CheckUrl. The messages cover an empty input, a malformed URL, a host outside the site, and a
    ''' non-album link on a main host.
    ''' </summary>
    Public Function voiletChangeurl(ByVal voileturl As String)
        If voileturl <> "" Then
            If CheckUrl(voileturl) = True Then
                Dim hosturl As String = geturlhome(voileturl)
                ' Both main hosts also contain ".yupoo.com", so this check lets them through as
                ' well as any subdomain.
                If ChkhostUrl(hosturl, ".yupoo.com") = True Then
                    Dim arr() As String = voileturl.Split("/")
                    If hosturl = "http://v.yupoo.com" Or hosturl = "http://www.yupoo.com" Then
                        If InStr(voileturl, "/albums") Then
                            Return arr(0) & "//" & arr(2) & "/" & arr(3) & "/" & arr(4) & "/" & arr(5) & "/"
                        Else
                            Return "非相册链接地址"
                        End If
                    Else
                        ' On a user subdomain, the first host label is taken as the user name.
                        ' "u.v.yupoo.com" leads to the albums list of u on the v host; any other
                        ' subdomain leads to the one on the www host.
                        Dim hostParts() As String = arr(2).Split(".")
                        If InStr(hosturl, ".v.yupoo.com") Then
                            Return "http://v.yupoo.com" & "/photos/" & hostParts(0) & "/albums/"
                        Else
                            Return "http://www.yupoo.com" & "/photos/" & hostParts(0) & "/albums/"
                        End If
                    End If
                Else
                    Return "对不起暂时只支持采集又拍"
                End If
            Else
                Return "链接格式不正确"
            End If
        Else
            Return "对不起，采集地址不能为空"
        End If
    End Function
    '去除掉不合法的字符
    Public Function SanitizeFileName(ByVal str As String)
        ' Replaces the nine characters Windows forbids in file names, and also "[", with "_", so
        ' "a:b?c" gives "a_b_c".
        Dim strans As String
        strans = str
        Dim strzd As String = "_"
        strans = Replace(strans, """", strzd)
        strans = Replace(strans, "*", strzd)
        strans = Replace(strans, "/", strzd)
        strans = Replace(strans, ":", strzd)
        strans = Replace(strans, "<", strzd)
        strans = Replace(strans, ">", strzd)
        strans = Replace(strans, "?", strzd)
        strans = Replace(strans, "[", strzd)
        strans = Replace(strans, "\", strzd)
        strans = Replace(strans, "|", strzd)
        Return strans
    End Function

    ''' <summary>
    ''' Sums the count strings that getimgnum fills in, so {"12", "30"} gives 42. CInt converts
    ''' Nothing to 0 and raises InvalidCastException on text that is not a number. An empty array
    ''' gives 0.
    ''' </summary>
    Public Function GetTotalImgNum(ByVal strarr() As String) As Integer
        Dim gg As Integer
        Dim totalpage As Integer = 0
        If strarr.Length <> 0 Then
            For gg = 0 To strarr.Length - 1
                totalpage = totalpage + CInt(strarr(gg))
            Next
        Else
            totalpage = 0
        End If
        Return totalpage
    End Function

    ''' <summary>
    ''' Reads the page title and keeps the part before "的相册" ("'s albums") or, failing that, before
    ''' "的主页" ("'s home page"). For "abc的相册 - site", InStr returns 4, so Left keeps three
    ''' characters, "abc". Only the last &lt;title&gt; match is used, and the result is sanitized
    ''' for use as a file name.
    ''' </summary>
    Public Function GetHomeTitle(ByVal htmlpagecon As String, ByVal homeurl As String) As String
        Dim hometitle As String = Nothing
        Dim assreg As Regex = New Regex("<title>[\s\S]*?<\/title>")
        Dim matches As MatchCollection = assreg.Matches(htmlpagecon)
        For Each m As Match In matches
            hometitle = m.Value
        Next
        assreg = Nothing
        hometitle = Replace(hometitle, "<title>", "")
        hometitle = Replace(hometitle, "</title>", "")
        ' A title with neither marker is kept whole.
        Dim regcont As Integer = Len(hometitle) + 1
        If InStr(hometitle, "的相册") > 0 Then
            regcont = InStr(hometitle, "的相册")
        Else
            If InStr(hometitle, "的主页") > 0 Then
                regcont = InStr(hometitle, "的主页")
            End If
        End If
        Return SanitizeFileName(Left(hometitle, regcont - 1))
    End Function
#Region "xml创建，基础方法"
    ''' <summary>
    ''' Writes a new settings file at allpath, replacing any existing file, with one Config root
    ''' holding SetPara, WaterMark and BorderWaterMark groups of string values. The sqlip value is
    ''' fetched over the network through ReaderSxml while the file is being written, so what is
    ''' stored depends on that fetch, and it is "error" when the fetch throws. Exceptions are shown
    ''' in a message box.
    ''' </summary>
    Public Sub createXML(ByVal allpath As String, ByVal savepath As String)
        Try
            ' Create the writer.
            Dim writer As Xml.XmlTextWriter = New Xml.XmlTextWriter(allpath, System.Text.Encoding.GetEncoding("utf-8"))

            ' Write the document with some private elements.
            writer.Formatting = Xml.Formatting.Indented
            ' The declaration is written raw instead of through WriteStartDocument, so the writer
            ' adds no declaration of its own.
            writer.WriteRaw("<?xml version=""1.0"" encoding=""utf-8"" ?>")
            writer.WriteStartElement("Config")

            writer.WriteStartElement("SetPara")
            writer.WriteAttributeString("value", "test")
            writer.WriteElementString("savepath", savepath)
            writer.WriteElementString("ad", "true") '广告
            writer.WriteElementString("opensnimgname", "true") '使用上个文件夹名称
            writer.WriteElementString("viewinie", "false")
            writer.WriteElementString("creatfile", "true") '图片采集
            writer.WriteElementString("creatalbumfile", "true") '创建相册
            writer.WriteElementString("openondown", "false") '打开采集的图片
            writer.WriteElementString("openquicksearch", "false") '开启快速定位
            writer.WriteElementString("sqlip", ReaderSxml("http://config.example/config.xml", "ip")) 'SQLIP
            writer.WriteEndElement()

            writer.WriteStartElement("WaterMark")
            writer.WriteElementString("WaterMarkOpen", "false") '打开水印 
            writer.WriteElementString("Transparent", "190") '透明度 
            writer.WriteElementString("TextMark", "示例网")
            ' Font and colour are packed as pipe-separated strings, "name|size|style" and "R|G|B",
            ' which readers have to split themselves.
            writer.WriteElementString("TextFont", "黑体|56|FontStyle.Bold") '字体
            writer.WriteElementString("TextColor", "199|200|202") '字体颜色
            writer.WriteElementString("TextStr", "")
            writer.WriteElementString("ImgMark", "true") '图片水印
            writer.WriteElementString("ImgPath", "data/shuiyin.png")
            writer.WriteElementString("TYwidthOpen", "false") '同样宽度开 
            writer.WriteElementString("TYwidth", "0") '水印宽度
            writer.WriteElementString("SaveQuality", "80")
            writer.WriteEndElement()

            writer.WriteStartElement("BorderWaterMark")
            writer.WriteElementString("BorderOpen", "false")
            writer.WriteElementString("BorderImgPath", "data/background.jpg")
            writer.WriteElementString("py_x", "25")
            writer.WriteElementString("py_y", "151")
            writer.WriteElementString("FatherBmp", "data/default.jpg")
            writer.WriteElementString("boolcut", "true")
            writer.WriteElementString("limtWidth", "700")
            writer.WriteElementString("limtHeight", "467")
            writer.WriteElementString("boolpicmark", "true")
            writer.WriteElementString("pic_x", "587")
            writer.WriteElementString("pic_y", "97")
            writer.WriteElementString("pic_Lwidth", "138")
            writer.WriteElementString("pic_Lheight", "54")
            writer.WriteElementString("booltextmark", "true")
            writer.WriteElementString("textmark", "1")
            writer.WriteElementString("text_x", "24")
            writer.WriteElementString("text_y", "17")
            writer.WriteEndElement()


            ' Closes Config, the only element still open, and always writes an explicit </Config>
            ' tag.
            writer.WriteFullEndElement()
            writer.Close()
        Catch objError As Exception
            MsgBox(objError.Message & vbCrLf & objError.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Wraps one name/value pair into single-element arrays so modifXML can set a single setting,
    ''' as in editone(path, "Config", "savepath", newPath).
    ''' </summary>
    Public Sub editone(ByVal allpaths As String, ByVal rootNames As String, ByVal paraname As String, ByVal paravalue As String)
        Dim mm() As String = {paraname}
        Dim nn() As String = {paravalue}
        Call modifXML(allpaths, rootNames, mm, nn)
    End Sub

    ''' <summary>
    ''' Loads allpath, takes the element that rootName selects as an XPath expression, and walks
    ''' exactly two levels below it: its child groups, then their children. Each grandchild whose
    ''' name equals elementNameArry(i) gets innerTextArry(i), so a name found in several groups is
    ''' set in all of them, and innerTextArry needs at least as many entries as elementNameArry. A
    ''' missing file is skipped without notice. A rootName that matches nothing makes
    ''' SelectSingleNode return Nothing, and the next member access throws NullReferenceException.
    ''' </summary>
    Public Sub modifXML(ByVal allpath As String, ByVal rootName As String, ByVal elementNameArry() As String, ByVal innerTextArry() As String)
        If My.Computer.FileSystem.FileExists(allpath) Then
            Dim xmlDoc As New Xml.XmlDocument
            xmlDoc.Load(allpath)

            Dim nodelist As Xml.XmlNodeList = xmlDoc.SelectSingleNode(rootName).ChildNodes

            For Each node As Xml.XmlNode In nodelist
                ' Child nodes are assigned to XmlElement variables, so a comment or text node at
                ' either level raises InvalidCastException. The file that createXML writes has
                ' only elements at these levels.
                Dim ele As Xml.XmlElement = node
                Dim nodelist2 As Xml.XmlNodeList = ele.ChildNodes

                For Each node1 As Xml.XmlNode In nodelist2

                    Dim ele2 As Xml.XmlElement = node1
                    For i As Integer = 0 To elementNameArry.Length - 1
                        If ele2.Name = elementNameArry(i) Then
                            ele2.InnerText = innerTextArry(i)
                        End If

                    Next
                Next
            Next
            ' The document is saved back to the same path even when no element matched.
            xmlDoc.Save(allpath)
        End If
    End Sub

    ''' <summary>
    ''' Shows every text node of the file in one message box as "element=value" lines, pairing each
    ''' value with the most recently opened element. A missing file shows nothing, and load errors
    ''' are shown with their stack trace.
    ''' </summary>
    Public Sub readXMl(ByVal allpath As String)
        Try
            If My.Computer.FileSystem.FileExists(allpath) Then
                Dim xmlDoc As New Xml.XmlDocument
                xmlDoc.Load(allpath)

                Dim xmlReader As New Xml.XmlNodeReader(xmlDoc)

                Dim strSpace As String = ""
                Dim strName As String = Nothing
                While (xmlReader.Read())

                    Select Case xmlReader.NodeType

                        Case Xml.XmlNodeType.Element
                            strName = xmlReader.Name

                        Case Xml.XmlNodeType.Text
                            strSpace = strSpace & strName & "=" & xmlReader.Value & vbCrLf

                    End Select

                End While
                MsgBox(strSpace)
            End If
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the text of the last element named Elementnames anywhere in the file, since later
    ''' matches overwrite earlier ones; the name comparison is exact and case-sensitive. A missing
    ''' file or an absent element gives Nothing, and any exception, such as malformed XML, gives "".
    ''' </summary>
    Public Function GetreadonlyXMl(ByVal allpath As String, ByVal Elementnames As String)
        Dim getreturn As String = Nothing
        Try
            If My.Computer.FileSystem.FileExists(allpath) Then

                Dim xmlDoc As New Xml.XmlDocument
                xmlDoc.Load(allpath)

                Dim xmlReader As New Xml.XmlNodeReader(xmlDoc)
                Dim strSpace As String = ""
                Dim strName As String = Nothing
                While (xmlReader.Read())
                    Select Case xmlReader.NodeType
                        Case Xml.XmlNodeType.Element
                            strName = xmlReader.Name
                        Case Xml.XmlNodeType.Text
                            If strName.Equals(Elementnames) Then
                                getreturn = xmlReader.Value
                            End If
                    End Select
                End While
            End If
        Catch ex As Exception
            getreturn = ""
        End Try
        Return getreturn
    End Function

#End Region

    ''' <summary>
    ''' Fetches url and returns the text inside the last &lt;strsearch ...&gt;...&lt;/strsearch&gt;
    ''' element found on a single line, with inner tags removed, so strsearch "ip" with
    ''' "&lt;ip&gt;x&lt;/ip&gt;" gives "x". strsearch goes into the pattern unescaped, so it must
    ''' contain no regex metacharacters. An empty page gives "", no matching element gives Nothing,
    ''' and any exception, including a failed request, gives "error".
    ''' </summary>
    Public Function ReaderSxml(ByVal url As String, ByVal strsearch As String) As String
        Dim sa As String = Nothing
        Try
            Dim config As String = Getpagehtml(url)
            If config <> "" Then
                Dim fiststr As String = "<" & strsearch & "[^>]*>(.*?)<\/" & strsearch & ">"
                Dim assreg As Regex = New Regex(fiststr)
                Dim matches As MatchCollection = assreg.Matches(config)
                For Each m As Match In matches
                    sa = m.Value
                Next
                assreg = Nothing
            Else
                sa = ""
            End If
            If sa <> "" Then
                sa = RemoveHTML(sa)
            End If
        Catch ex As Exception
            sa = "error"
        End Try
        Return sa
    End Function

    ''' <summary>
    ''' Finds a heading whose link text contains the search words and returns "title@link"; the link
    ''' comes from getsearlink and so ends in "?style=story". The key "red car" becomes the pattern
    ''' fragment "red(.*?)car". When several headings match, the last one on the page wins. No
    ''' match, an empty key or empty content gives "".
    ''' </summary>
    Public Function searchkeyfunc(ByVal constr As String, ByVal searchkey As String, ByVal searhomeurl As String) As String
        Dim keystr As String
        Dim found As String = Nothing
        Dim str As String = Nothing
        Dim link As String = Nothing
        ' Spaces become "(.*?)", so the words must appear in order with anything between; other
        ' characters in the key are matched as they are.
        keystr = Regex.Escape(Trim(searchkey)).Replace("\ ", " ")
        If keystr <> "" And constr <> "" Then
            If InStr(keystr, " ") > 0 Then
                keystr = keystr.Replace(" ", "(.*?)")
            End If
            ' The heading must open with an anchor and contain the key before </h4> on the same
            ' line, as the headings geth4 collects do.
            Dim strt As String = "<h4><a[^>]*>(.*?)" & keystr & "(.*?)<\/h4>"
            Dim assreg As Regex = New Regex(strt)
            Dim matches As MatchCollection = assreg.Matches(constr)
            For Each m As Match In matches
                found = m.Value
            Next
            assreg = Nothing
        Else
            found = ""
        End If
        If found <> "" Then
            ' Tags are stripped from the matched heading and "@" is removed from the title, so the
            ' title adds no "@" beside the separator in the return value.
            str = Replace(Removea(Removeh4(found)), "@", "")
            link = getsearlink(found, searhomeurl)
            Return str & "@" & link
        Else
            Return ""
        End If
    End Function

#Region "水印合成"
    ''' <summary>
    ''' Can resize FatherBmp to a fixed width, draw a centred picture mark, and draw a text mark at
    ''' (10, 10), with ALPHA used both for the text brush and for Maketransparent. With all three
    ''' flags False, the input comes back untouched. Without boolcut, the marks are drawn straight
    ''' onto FatherBmp, so the caller's bitmap is changed and returned. With boolcut, a new bitmap
    ''' is returned, unless no mark is requested and the height stays the same.
    ''' </summary>
    Public Function CYPPWatermark _
(ByVal FatherBmp As Bitmap,
ByVal boolcut As Boolean, _
ByVal limtwidth As Integer, _
ByVal boolpicmark As Boolean, _
    ByVal picmark As Bitmap, _
        ByVal picsite As String, _
ByVal booltextmark As Boolean, _
        ByVal textmark As String, _
ByVal textsite As String, _
ByVal ALPHA As Byte, _
ByVal colorIn As Color, _
ByVal fontIn As Font) _
As Bitmap

        If boolcut = True Or boolpicmark = True Or booltextmark = True Then
            Dim colorTextbrush As Color = Color.FromArgb(ALPHA, colorIn.R, colorIn.G, colorIn.B)
            Dim textBrush As New SolidBrush(colorTextbrush)
            Dim fontText As Font
            fontText = fontIn
            Dim t_x As Integer = 10
            Dim t_y As Integer = 10




            Dim ResultBmp As Bitmap
            Dim tmpBmp As Bitmap
            tmpBmp = FatherBmp
            ResultBmp = Nothing


            If boolcut = True Then
                Dim width As Integer
                Dim height As Integer
                ' A limtwidth of 0 selects the 750-pixel default.
                If limtwidth = 0 Then
                    width = 750
                Else
                    width = limtwidth
                End If
                Dim ratio As Double = 0
                If tmpBmp.Width = width Then
                    height = tmpBmp.Height
                Else
                    If tmpBmp.Width > width Then
                        ' The height keeps the aspect ratio: 1000x600 to width 750 gives ratio 0.25
                        ' and height 450; 500x300 to 750 gives ratio 0.5 and height 450.
                        ratio = (tmpBmp.Width - width) / tmpBmp.Width
                        ' Assigning the Double product to an Integer rounds to the nearest value,
                        ' with ties to even, so a 1000x601 source scaled to 750 gets height 451
                        ' (from 450.75).
                        height = tmpBmp.Height * (1 - ratio)
                    Else
                        ratio = (width - tmpBmp.Width) / tmpBmp.Width
                        height = tmpBmp.Height * (1 + ratio)
                    End If
                End If

                If boolpicmark = True Or booltextmark = True Then
                    ' The scaled copy is drawn into a new bitmap of the target size, using bicubic
                    ' interpolation for the resampling.
                    Dim bm As New Bitmap(width, height)
                    Dim g As Graphics = Graphics.FromImage(bm)
                    g.SmoothingMode = SmoothingMode.HighQuality
                    g.CompositingQuality = CompositingQuality.HighQuality
                    g.InterpolationMode = InterpolationMode.HighQualityBicubic
                    g.DrawImage(tmpBmp, New Rectangle(0, 0, width, height))

                    If boolpicmark = True Then
                        ' The picture mark keeps its own size and is centred, so on a 750x450
                        ' result a 138x54 mark lands at (306, 198). Maketransparent alters picmark
                        ' itself, which changes the caller's mark bitmap too.
                        g.DrawImage(Maketransparent(picmark, ALPHA), _
        New Rectangle((width - picmark.Width) / 2, (height - picmark.Height) / 2, picmark.Width, picmark.Height), _
        0, 0, picmark.Width, picmark.Height, GraphicsUnit.Pixel)
                    End If
                    If booltextmark = True Then
                        g.DrawString(textmark, fontText, textBrush, t_x, t_y)
                    End If
                    g.Dispose()
                    ResultBmp = bm
                Else
                    If height <> tmpBmp.Height Then
                        Dim bm As New Bitmap(width, height)
                        Dim g As Graphics = Graphics.FromImage(bm)
                        g.SmoothingMode = SmoothingMode.HighQuality
                        g.CompositingQuality = CompositingQuality.HighQuality
                        g.InterpolationMode = InterpolationMode.HighQualityBicubic
                        g.DrawImage(tmpBmp, New Rectangle(0, 0, width, height))
                        g.Dispose()
                        ResultBmp = bm
                    Else
                        ResultBmp = tmpBmp
                    End If
                End If
            Else
                Dim width As Integer
                Dim height As Integer
                width = tmpBmp.Width
                height = tmpBmp.Height
                ' Graphics.FromImage raises an exception for bitmaps with an indexed pixel format,
                ' such as many GIFs, so only non-indexed sources can be marked in place.
                Dim g As Graphics = Graphics.FromImage(tmpBmp)
                g.SmoothingMode = SmoothingMode.HighQuality
                g.CompositingQuality = CompositingQuality.HighQuality
                g.InterpolationMode = InterpolationMode.HighQualityBicubic
                If boolpicmark = True Then
                    g.DrawImage(Maketransparent(picmark, ALPHA), _
                    New Rectangle((width - picmark.Width) / 2, (height - picmark.Height) / 2, picmark.Width, picmark.Height), _
                    0, 0, picmark.Width, picmark.Height, GraphicsUnit.Pixel)
                End If
                If booltextmark = True Then
                    g.DrawString(textmark, fontText, textBrush, t_x, t_y)
                End If
                g.Dispose()
                ResultBmp = tmpBmp
            End If
            textBrush.Dispose()
            Return ResultBmp
        Else
            Return FatherBmp
        End If
    End Function

    ''' <summary>
    ''' Sets every pixel whose alpha is nonzero and at least ALPHA to exactly ALPHA, and leaves
    ''' fainter pixels alone. With ALPHA 190, a pixel of alpha 255 becomes 190 and one of alpha 100
    ''' stays 100, so the alpha step changes nothing more on a repeat call. After that, the colour
    ''' of the top-left pixel is made transparent throughout, treating it as background. ALPHA 255
    ''' returns the bitmap unchanged. The bitmap is modified in place and also returned.
    ''' </summary>
    Public Function Maketransparent(ByVal picmark As Bitmap, ByVal ALPHA As Byte)
        Dim curPoint As Color '当前点
        If ALPHA < 0 Or ALPHA > 255 Then
            ALPHA = 96 '透明度
        End If
        If ALPHA <> 255 Then
            If ALPHA <> 255 Then
                For i As Integer = 0 To picmark.Height - 1
                    For j As Integer = 0 To picmark.Width - 1
                        '获得当前点的信息，包括ARGB值等等
                        curPoint = picmark.GetPixel(j, i)
                        If curPoint.A <> 0 And curPoint.A >= ALPHA Then
                            '修改ALPHA值
                            picmark.SetPixel(j, i, Color.FromArgb(ALPHA, curPoint.R, curPoint.G, curPoint.B))
                        End If
                    Next
                Next
            End If
            If picmark.GetPixel(0, 0).A <> 0 Then
                '处理透明
                picmark.MakeTransparent(picmark.GetPixel(0, 0))
            End If
        End If
        Return picmark
    End Function

    ''' <summary>
    ''' Builds a framed picture on BGBmp, which is drawn on and returned, so the caller's background
    ''' bitmap is changed. FatherBmp is placed according to its size, then a picture mark is
    ''' stretched into the pic_ rectangle. Finally the number textmark, padded to two digits ("7"
    ''' becomes "07"), is drawn at (text_x, text_y) with a fully opaque brush, so ALPHA affects only
    ''' the picture mark.
    ''' </summary>
    Public Function BorderWatermark _
            (ByVal BGBmp As Bitmap, ByVal py_x As Integer, ByVal py_y As Integer, _
            ByVal FatherBmp As Bitmap, ByVal boolcut As Boolean, ByVal limtWidth As Integer, ByVal limtHeight As Integer, _
            ByVal boolpicmark As Boolean, ByVal picmark As Bitmap, ByVal pic_x As Integer, ByVal pic_y As Integer, ByVal pic_Lwidth As Integer, ByVal pic_Lheight As Integer, _
            ByVal booltextmark As Boolean, ByVal textmark As Integer, ByVal text_x As Integer, ByVal text_y As Integer, ByVal ALPHA As Integer, _
              ByVal colorIn As Color, ByVal fontIn As Font) As Bitmap

        Dim colorTextbrush As Color = Color.FromArgb(255, colorIn.R, colorIn.G, colorIn.B)
        Dim textBrush As New SolidBrush(colorTextbrush)
        Dim fontText As Font
        fontText = fontIn

        Dim t_x As Integer = text_x
        Dim t_y As Integer = text_y

        Dim texts As String = textmark.ToString
        If Len(texts) = 1 Then
            texts = "0" & texts
        Else
            texts = texts
        End If
        Dim g As Graphics = Graphics.FromImage(BGBmp)
        g.SmoothingMode = SmoothingMode.HighQuality
        g.CompositingQuality = CompositingQuality.HighQuality
        g.InterpolationMode = InterpolationMode.HighQualityBicubic
        ' A source within both limits keeps its size, centred horizontally and centred vertically
        ' in the band from py_y to the bottom. With BGBmp 800x600, py_y 151 and a 500x300 source,
        ' y = (600 + 151 - 300) / 2 = 225.5, which rounds to 226.
        If FatherBmp.Width <= limtWidth And FatherBmp.Height <= limtHeight Then
           g.DrawImage(FatherBmp, New Rectangle((BGBmp.Width - FatherBmp.Width) / 2, (BGBmp.Height + py_y - FatherBmp.Height) / 2, FatherBmp.Width, FatherBmp.Height), _
                0, 0, FatherBmp.Width, FatherBmp.Height, GraphicsUnit.Pixel)
        Else
            If FatherBmp.Width <= limtWidth And FatherBmp.Height > limtHeight Then
                Dim width As Integer
                ' A source that is too tall but narrow enough is scaled to limtHeight, keeping its
                ' aspect ratio, and placed at py_y. A 600x934 source with limtHeight 467 gets
                ' width (1 - 467/934) * 600 = 300.
                width = (1 - ((FatherBmp.Height - limtHeight) / FatherBmp.Height)) * FatherBmp.Width
                g.DrawImage(FatherBmp, New Rectangle((BGBmp.Width - width) / 2, py_y, width, limtHeight), _
                    0, 0, FatherBmp.Width, FatherBmp.Height, GraphicsUnit.Pixel)
            Else
                ' Any source wider than limtWidth is stretched to exactly limtWidth by limtHeight
                ' at (py_x, py_y), so its aspect ratio is not kept.
                g.DrawImage(FatherBmp, New Rectangle(py_x, py_y, limtWidth, limtHeight))
            End If
        End If

        If boolpicmark = True Then
            ' The mark is scaled into pic_Lwidth by pic_Lheight at (pic_x, pic_y). ALPHA is an
            ' Integer here and is narrowed to Byte for Maketransparent, so a value outside 0 to
            ' 255 raises OverflowException.
            g.DrawImage(Maketransparent(picmark, ALPHA), _
        New Rectangle(pic_x, pic_y, pic_Lwidth, pic_Lheight))
        End If
        If booltextmark = True Then
            g.DrawString(texts, fontText, textBrush, t_x, t_y)
        End If
        g.Dispose()
        textBrush.Dispose()
        Return BGBmp
    End Function

#End Region

#Region "google搜索"
    ''' <summary>
    ''' Finds linked thumbnails whose &lt;img&gt; attributes contain the key, each "&lt;a
    ''' ...&gt;&lt;img ... /&gt;&lt;/a&gt;" on one line, and joins them with "|", leaving a trailing
    ''' "|". Spaces in the key become "(.*?)" as in searchkeyfunc, and other characters are escaped.
    ''' An empty Str gives "", and no match gives Nothing.
    ''' </summary>
    Public Function getsear(ByVal Str As String, ByVal getkey As String)
        Dim setst As String = Nothing
        Dim assreg As Regex
        getkey = Regex.Escape(getkey).Replace("\ ", " ")
        If InStr(getkey, " ") > 0 Then
            getkey = Replace(getkey, " ", "(.*?)")
        End If
        If Str <> "" Then
            assreg = New Regex("<a[^>]*><img(.*?)" & getkey & "(.*?)\/><\/a>")
            Dim matches As MatchCollection = assreg.Matches(Str)
            For Each m As Match In matches
                setst = setst & m.Value & "|"
            Next
            assreg = Nothing
        Else
            setst = ""
        End If
        Return setst
    End Function

    ''' <summary>
    ''' Returns only the last self-closing &lt;img ... /&gt; tag in Str, or Nothing when there is
    ''' none; empty input gives "".
    ''' </summary>
    Public Function GetImgTags(ByVal Str As String)
        Dim setst As String = Nothing
        If Str <> "" Then
            Dim assreg As Regex = New Regex("<img[^>]*\/>")
            Dim matches As MatchCollection = assreg.Matches(Str)
            For Each m As Match In matches
                setst = m.Value
            Next
            assreg = Nothing

        Else
            setst = ""
        End If
        Return setst
    End Function

    ''' <summary>
    ''' This overload of the getsmallimg Sub is told apart by its single parameter. It returns only
    ''' the last image URL that the same pattern matches, while the Sub keeps them all.
    ''' </summary>
    Public Function getsmallimg(ByVal Str As String)
        Dim setst As String = Nothing
        If Str <> "" Then
            Dim assreg As Regex = New Regex("http:\/\/(v|photo).yupoo.com\/.+?\.(gif|jpg|png)\b")
            Dim matches As MatchCollection = assreg.Matches(Str)
            For Each m As Match In matches
                setst = m.Value
            Next
            assreg = Nothing
        Else
            setst = ""
        End If
        Return setst
    End Function
    Public Function getaurl(ByVal Str As String)
        Dim setst As String = Nothing
        If Str <> "" Then
            Dim assreg As Regex = New Regex("href=.+?(\"")\B")
            Dim matches As MatchCollection = assreg.Matches(Str)
            For Each m As Match In matches
                setst = Replace(Replace(Replace(m.Value, "href", ""), "=", ""), """", "")
                If InStr(setst, "http://") <> 0 Then
                    setst = setst
                Else
                    setst = "http://v.yupoo.com" & setst
                End If
            Next
            assreg = Nothing
        Else
            setst = ""
        End If
        Return setst
    End Function

    ''' <summary>
    ''' Returns the last alt attribute value, stripped like the href values, so alt="Sea view" gives
    ''' "Sea view". There is Nothing when no alt attribute exists, and "" for empty input.
    ''' </summary>
    Public Function getseartitle(ByVal Str As String)
        Dim setst As String = Nothing
        If Str <> "" Then
            Dim assreg As Regex = New Regex("alt=.+?(\"")\B")
            Dim matches As MatchCollection = assreg.Matches(Str)
            For Each m As Match In matches
                setst = Replace(Replace(Replace(m.Value, "alt", ""), "=", ""), """", "")

            Next
            assreg = Nothing
        Else
            setst = ""
        End If
        Return setst
    End Function

#End Region

#Region "采集区间设置"
    ''' <summary>
    ''' Converts a 1-based item number getwho into batch and position when maxnum divides evenly
    ''' into batches of caifen. It returns batch * 10 + position, with batches counted from 0 and
    ''' positions from 1. With caifen 5 and maxnum 20, item 7 is batch 1, position 2, giving 12. An
    ''' uneven split returns getwho unchanged, a getwho outside 1 to maxnum gives 0, and caifen 0
    ''' raises DivideByZeroException.
    ''' </summary>
    Public Function caifenjinwei(ByVal getwho As Integer, ByVal caifen As Integer, ByVal maxnum As Integer)
        Dim rtn As Integer = 0
        Dim i As Integer
        Dim t As Integer
        Dim j As Integer
        If maxnum Mod caifen = 0 Then
            j = 0
            i = 1
            For t = 1 To maxnum
                ' i counts from 1 to caifen within a batch; reaching caifen + 1 resets it to 1 and
                ' moves on to the next batch.
                If (i Mod (caifen + 1)) = 0 Then
                    i = 1
                    j = j + 1
                End If
                If t = getwho Then
                    rtn = j * 10 + i
                    Exit For
                End If
                i = i + 1
            Next
        Else
            rtn = getwho
        End If
        Return rtn
    End Function

    ''' <summary>
    ''' Lists batch sizes as a comma-separated string: modnum full batches of caifennum, then the
    ''' remainder of maxnum divided by caifennum, if there is one. modnum 3, caifennum 5 and maxnum
    ''' 17 give "5,5,5,2". modnum is used as given rather than derived from maxnum, and caifennum 0
    ''' raises DivideByZeroException.
    ''' </summary>
    Public Function getonenumre(ByVal modnum As Integer, ByVal caifennum As Integer, ByVal maxnum As Integer)
        Dim i As Integer
        Dim str As String = ""
        Dim b As Integer = maxnum Mod caifennum
        For i = 0 To modnum - 1
            If i = 0 Then
                str = caifennum.ToString
            Else
                str = str & "," & caifennum.ToString
            End If
        Next
        If b <> 0 Then
            str = str & "," & b.ToString
        End If
        Return str
    End Function

    ''' <summary>
    ''' Returns True when every comma-separated item passes IsNumeric. "5, 6" passes, while "" and
    ''' "5,,6" fail because each contains an empty item.
    ''' </summary>
    Public Function arrallisnum(ByVal list As String)
        Dim str() As String = list.Split(",")
        Dim issig As Boolean = True
        Dim i As Integer
        For i = 0 To str.GetUpperBound(0)

            If Not IsNumeric(str(i)) Then
                issig = False
                Exit For
            End If

        Next
        Return issig
    End Function

    ''' <summary>
    ''' Sums a comma-separated list, so "5,5,5,2" gives 17. CInt rounds decimals half to even and
    ''' throws on non-numeric items, which arrallisnum can rule out beforehand.
    ''' </summary>
    Public Function GetArrIntSum(ByVal list As String)
        Dim str() As String = list.Split(",")
        Dim i, allsum As Integer
        allsum = 0
        For i = 0 To str.GetUpperBound(0)
            allsum = allsum + CInt(str(i))
        Next
        Return allsum
    End Function

    ''' <summary>
    ''' Drops the last comma-separated item, so "5,5,2" gives "5,5". A list without a comma, which
    ''' has only one item, gives "".
    ''' </summary>
    Public Function CutLastArr(ByVal list As String)
        Dim result As String = ""
        If InStr(list, ",") > 0 Then
            Dim items() As String = list.Split(",")
            Dim i As Integer
            Dim last As Integer = items.GetUpperBound(0) - 1
            For i = 0 To last
                If i = 0 Then
                    result = items(i)
                Else
                    result = result & "," & items(i)
                End If
            Next
        End If
        Return result
    End Function

#End Region

End Class
