' WebStub: a stand-in for the album site and the maker's config server, used through http_proxy.
' The program under test runs with http_proxy=http://127.0.0.1:PORT, so every plain http request
' it makes arrives here with the original host in Request.Url, and is answered from a folder:
'   ALBUMS/USER/ALBUM/NAME   image files; ALBUM is both the album's id and its title.
' Served (anything else is 404):
'   http://www.album-tool.example/config.xml and http://config.example/config.xml
'       <open>false</open> (the licence switch, always refused) and <ip> (the --ip option)
'   http://www.yupoo.com/photos/USER/albums/                   the user's album list
'   http://www.yupoo.com/photos/USER/albums/ALBUM/?style=story  page 1 of an album
'   http://www.yupoo.com/photos/USER/albums/ALBUM/?page=N       page N of an album
'   http://photo.yupoo.com/USER/ALBUM/NAME                      the image file itself
' Usage: mono WebStub.exe --port 8089 --albums DIR --pagesize 20 --ip 127.0.0.1
Module WebStub
    Dim albumDir As String = "."
    Dim pageSize As Integer = 20
    Dim sqlIp As String = "127.0.0.1"
    ReadOnly imageTypes As New Dictionary(Of String, String) From {
        {".jpg", "image/jpeg"}, {".jpeg", "image/jpeg"}, {".png", "image/png"},
        {".gif", "image/gif"}, {".bmp", "image/bmp"}}

    Sub Main(ByVal args() As String)
        Dim port As Integer = 8089
        For i As Integer = 0 To args.Length - 2
            Select Case args(i)
                Case "--port" : port = CInt(args(i + 1))
                Case "--albums" : albumDir = args(i + 1)
                Case "--pagesize" : pageSize = Math.Max(1, CInt(args(i + 1)))
                Case "--ip" : sqlIp = args(i + 1)
            End Select
        Next
        ' "*" is needed so that requests for any host name are accepted.
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://*:" & port & "/")
        listener.Start()
        Console.WriteLine("webstub listening on port " & port & ", albums in " & Path.GetFullPath(albumDir))
        Do
            Dim ctx As HttpListenerContext = listener.GetContext()
            Try
                Answer(ctx)
            Catch ex As Exception
                Console.WriteLine("error: " & ex.Message)
            End Try
        Loop
    End Sub

    Sub Answer(ByVal ctx As HttpListenerContext)
        Dim url As Uri = ctx.Request.Url
        Dim host As String = url.Host.ToLowerInvariant()
        Dim parts() As String = url.AbsolutePath.Trim("/"c).Split("/"c)
        For i As Integer = 0 To parts.Length - 1
            parts(i) = Uri.UnescapeDataString(parts(i))
        Next
        Dim body() As Byte = Nothing
        Dim type As String = "text/html; charset=utf-8"

        If (host = "www.album-tool.example" OrElse host = "config.example") AndAlso url.AbsolutePath = "/config.xml" Then
            type = "text/xml; charset=utf-8"
            body = Encoding.UTF8.GetBytes("<?xml version=""1.0"" encoding=""utf-8""?>" & vbLf & "<config>" & vbLf &
                "<open>false</open>" & vbLf & "<ip>" & sqlIp & "</ip>" & vbLf & "</config>" & vbLf)
        ElseIf host = "www.yupoo.com" AndAlso parts.Length = 3 AndAlso parts(0) = "photos" AndAlso parts(2) = "albums" Then
            Dim html As String = AlbumList(parts(1))
            If html IsNot Nothing Then body = Encoding.UTF8.GetBytes(html)
        ElseIf host = "www.yupoo.com" AndAlso parts.Length = 4 AndAlso parts(0) = "photos" AndAlso parts(2) = "albums" Then
            Dim page As Integer = 1
            If ctx.Request.QueryString("page") IsNot Nothing Then Integer.TryParse(ctx.Request.QueryString("page"), page)
            Dim html As String = AlbumPage(parts(1), parts(3), page)
            If html IsNot Nothing Then body = Encoding.UTF8.GetBytes(html)
        ElseIf host = "photo.yupoo.com" AndAlso parts.Length = 3 Then
            Dim names As List(Of String) = Images(parts(0), parts(1))
            If names IsNot Nothing AndAlso names.Contains(parts(2)) Then
                type = imageTypes(Path.GetExtension(parts(2)).ToLowerInvariant())
                body = File.ReadAllBytes(Path.Combine(albumDir, parts(0), parts(1), parts(2)))
            End If
        End If

        Dim res As HttpListenerResponse = ctx.Response
        If body Is Nothing Then
            res.StatusCode = 404
            type = "text/plain; charset=utf-8"
            body = Encoding.UTF8.GetBytes("not found" & vbLf)
        End If
        Console.WriteLine(res.StatusCode & " " & url.ToString())
        res.ContentType = type
        ' Images carry a Content-Length; pages are sent chunked, since Mono frees the connection of
        ' a response that is read to its end but never closed only when it has no Content-Length.
        If type.StartsWith("image/") Then res.ContentLength64 = body.Length Else res.SendChunked = True
        res.OutputStream.Write(body, 0, body.Length)
        res.Close()
    End Sub

    ' Image file names of ALBUMS/USER/ALBUM in name order, or Nothing when there is no such folder.
    Function Images(ByVal user As String, ByVal album As String) As List(Of String)
        If Not Safe(user) OrElse Not Safe(album) Then Return Nothing
        Dim dir As String = Path.Combine(albumDir, user, album)
        If Not Directory.Exists(dir) Then Return Nothing
        Dim names As New List(Of String)
        For Each f As String In Directory.GetFiles(dir)
            If imageTypes.ContainsKey(Path.GetExtension(f).ToLowerInvariant()) Then names.Add(Path.GetFileName(f))
        Next
        names.Sort(StringComparer.Ordinal)
        Return names
    End Function

    Function Safe(ByVal name As String) As Boolean
        Return name <> "" AndAlso name <> "." AndAlso name <> ".." AndAlso name.IndexOfAny(New Char() {"/"c, "\"c}) < 0
    End Function

    Function E(ByVal s As String) As String
        Return Uri.EscapeDataString(s)
    End Function

    Function H(ByVal s As String) As String
        Return s.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace("""", "&quot;")
    End Function

    ' The album list: one entry per album folder that holds images, with its first image as the
    ' thumbnail, its title in an <h4> link and its image count in <strong>.
    Function AlbumList(ByVal user As String) As String
        If Not Safe(user) OrElse Not Directory.Exists(Path.Combine(albumDir, user)) Then Return Nothing
        Dim albums As New List(Of String)
        For Each d As String In Directory.GetDirectories(Path.Combine(albumDir, user))
            albums.Add(Path.GetFileName(d))
        Next
        albums.Sort(StringComparer.Ordinal)
        Dim sb As New StringBuilder()
        sb.Append("<html>" & vbLf & "<head><title>" & H(user) & "的相册 - album site</title></head>" & vbLf & "<body>" & vbLf)
        sb.Append("<!-- CONTENT -->" & vbLf & "<ul class=""albums"">" & vbLf)
        For Each album As String In albums
            Dim names As List(Of String) = Images(user, album)
            If names Is Nothing OrElse names.Count = 0 Then Continue For
            Dim link As String = "/photos/" & E(user) & "/albums/" & E(album) & "/"
            sb.Append("<li>" & vbLf)
            sb.Append("<a href=""" & link & """><img src=""http://photo.yupoo.com/" & E(user) & "/" & E(album) & "/" & E(names(0)) & """ /></a>" & vbLf)
            sb.Append("<h4><a href=""" & link & """>" & H(album) & "</a></h4>" & vbLf)
            sb.Append("<p><strong>" & names.Count & "</strong> photos</p>" & vbLf)
            sb.Append("</li>" & vbLf)
        Next
        sb.Append("</ul>" & vbLf & "<!-- END CONTENT -->" & vbLf & "</body>" & vbLf & "</html>" & vbLf)
        Return sb.ToString()
    End Function

    ' One page of an album in the story layout; with more pages than one, a pager whose lines end
    ' in CRLF links every other page and then the next page.
    Function AlbumPage(ByVal user As String, ByVal album As String, ByVal page As Integer) As String
        Dim names As List(Of String) = Images(user, album)
        If names Is Nothing Then Return Nothing
        Dim pages As Integer = Math.Max(1, (names.Count + pageSize - 1) \ pageSize)
        If page < 1 OrElse page > pages Then Return Nothing
        Dim link As String = "/photos/" & E(user) & "/albums/" & E(album) & "/?page="
        Dim sb As New StringBuilder()
        sb.Append("<html>" & vbLf & "<head><title>" & H(album) & " - " & H(user) & " - album site</title></head>" & vbLf & "<body>" & vbLf)
        sb.Append("<h2>" & H(album) & "</h2>" & vbLf & "<div class=""story-item clearfix"">" & vbLf)
        For i As Integer = (page - 1) * pageSize To Math.Min(names.Count, page * pageSize) - 1
            sb.Append("<img src=""http://photo.yupoo.com/" & E(user) & "/" & E(album) & "/" & E(names(i)) & """ />" & vbLf)
        Next
        sb.Append("</div>" & vbLf & "<script type=""text/javascript"">" & vbLf & "</script>" & vbLf)
        If pages > 1 Then
            Dim lines As New List(Of String) From {"<div class=""pages"">"}
            If page > 1 Then lines.Add("<a href=""" & link & (page - 1) & """>&laquo; prev</a>")
            For p As Integer = 1 To pages
                If p = page Then lines.Add("<span class=""current"">" & p & "</span>") Else lines.Add("<a href=""" & link & p & """>" & p & "</a>")
            Next
            If page < pages Then lines.Add("<a href=""" & link & (page + 1) & """>next &raquo;</a>")
            lines.Add("</div>")
            sb.Append(String.Join(vbCrLf, lines) & vbLf)
        End If
        sb.Append("</body>" & vbLf & "</html>" & vbLf)
        Return sb.ToString()
    End Function
End Module
