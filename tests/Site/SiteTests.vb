Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' The web site's jobs through the running site (test.sh starts it on 127.0.0.1:8080 with start-site.sh).
''' </summary>
Public Class SiteTests

    Private Const Site As String = "http://127.0.0.1:8080"
    Private ReadOnly Cookies As New CookieContainer

    Private Function Send(ByVal path As String, Optional ByVal form As String = Nothing) As HttpWebResponse
        Dim req As HttpWebRequest = DirectCast(WebRequest.Create(Site & path), HttpWebRequest)
        req.CookieContainer = Cookies : req.AllowAutoRedirect = False : req.Timeout = 180000
        If form IsNot Nothing Then
            req.Method = "POST" : req.ContentType = "application/x-www-form-urlencoded"
            Dim bytes As Byte() = Encoding.UTF8.GetBytes(form)
            Using s = req.GetRequestStream() : s.Write(bytes, 0, bytes.Length) : End Using
        End If
        Try
            Return DirectCast(req.GetResponse(), HttpWebResponse)
        Catch ex As WebException When ex.Response IsNot Nothing
            Return DirectCast(ex.Response, HttpWebResponse)
        End Try
    End Function

    Private Function Text(ByVal path As String, Optional ByVal form As String = Nothing) As String
        Using r = Send(path, form), reader As New IO.StreamReader(r.GetResponseStream(), Encoding.UTF8)
            Return reader.ReadToEnd()
        End Using
    End Function

    Private Shared Function Form(ParamArray pairs As String()) As String
        Return String.Join("&", Enumerable.Range(0, pairs.Length \ 2).Select(Function(i) pairs(2 * i) & "=" & Uri.EscapeDataString(pairs(2 * i + 1))))
    End Function

    Private Function PostLogin(ByVal pwd As String) As HttpWebResponse
        Dim page As String = Text("/Login.aspx")
        Dim viewState As String = Regex.Match(page, "id=""__VIEWSTATE"" value=""([^""]*)""").Groups(1).Value
        Return Send("/Login.aspx", Form("__VIEWSTATE", viewState, "txtUserName", "admin", "txtPwd", pwd, "btnSubmit.x", "3", "btnSubmit.y", "3"))
    End Function

    <Fact>
    Public Sub AdministratorSignsInSeesTheFramesAndSignsOut()
        Using wrong = PostLogin("wrong-password")
            Assert.Equal(HttpStatusCode.OK, wrong.StatusCode)
            Assert.Equal("text/html; charset=utf-8", wrong.ContentType)
        End Using
        Using r = PostLogin("admin888")
            Assert.Equal(HttpStatusCode.Found, r.StatusCode)
            Assert.Equal("/Management/Default.aspx", r.Headers("Location"))
            Assert.NotNull(Cookies.GetCookies(New Uri(Site))("ZenvanexPassport"))
        End Using
        Assert.Contains("FrameLeft.aspx", Text("/Management/Default.aspx"))
        Assert.Contains("/Management/Media/MediaList.aspx", Text("/Management/FrameLeft.aspx"))
        Dim top As String = Text("/Management/FrameTop.aspx")
        Dim viewState As String = Regex.Match(top, "id=""__VIEWSTATE"" value=""([^""]*)""").Groups(1).Value
        Using r = Send("/Management/FrameTop.aspx", Form("__VIEWSTATE", viewState, "__EVENTTARGET", "LinkButton1", "__EVENTARGUMENT", ""))
            Assert.StartsWith("/Errors.aspx?v=3", r.Headers("Location"))
        End Using
        Using r = Send("/Management/Default.aspx")
            Assert.Equal("/Login.aspx", r.Headers("Location"))
        End Using
    End Sub

    <Fact>
    Public Sub MemberRegistersAndSignsIn()
        Dim name As String = "u" & Guid.NewGuid.ToString("N").Substring(0, 12)
        Dim fields As String = Form("UserName", name, "Nick", name, "Password", "secret123", "Password2", "secret123", "PasswordQuestion", "question", "PasswordAnswer", "answer", "Email", name & "@example.com")
        Assert.Contains("""status"":""True""", Text("/Regsiter.ashx?type=username&UserName=" & name))
        Assert.Contains("""msg"":""注册成功"",""status"":""True""", Text("/Regsiter.ashx", "type=register&" & fields))
        Assert.Contains("""status"":""False""", Text("/Regsiter.ashx?type=username&UserName=" & name))
        Assert.DoesNotContain("登录成功", Text("/login.ashx", Form("type", "login", "userName", name, "pwd", "wrong123")))
        Dim login As String = Text("/login.ashx", Form("type", "login", "userName", name, "pwd", "secret123"))
        Assert.Contains("登录成功", login)
        Assert.Contains("""username"":""" & name & """", Text("/Authenticate.ashx"))
    End Sub

    <Fact>
    Public Sub PlayCommentSearchAndListsOfAMedia()
        Dim name As String = "m" & Guid.NewGuid.ToString("N").Substring(0, 9)
        Using c As New SqlClient.SqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings("LocalSqlServer").ConnectionString)
            c.Open()
            Dim cmd As New SqlClient.SqlCommand("INSERT INTO dbo.DT_Media_List (ID2, UserName, Name, IsApproved, IsConverted) VALUES (@ID2, @UserName, @Name, 1, 1)", c)
            cmd.Parameters.AddWithValue("@ID2", Guid.NewGuid) : cmd.Parameters.AddWithValue("@UserName", "admin") : cmd.Parameters.AddWithValue("@Name", name)
            Assert.Equal(1, cmd.ExecuteNonQuery())
        End Using
        Dim search As String = Text("/Search.aspx?searchType=media&q=" & name & "&page=1&pageSize=10")
        Dim id As String = Regex.Match(search, "\{""ID"":""(\d+)"",""Name"":""" & name & """").Groups(1).Value
        Assert.NotEqual("", id)

        Assert.Equal("success", Text("/PlayerHandler.ashx?type=player&id=" & id))
        Assert.Equal("1", Text("/PlayerHandler.ashx?type=player&func=ding&id=" & id))
        Dim init As String = Text("/PlayerHandler.ashx?type=player&func=init&id=" & id)
        Assert.Contains("""Dig"":1", init)
        Assert.Contains("""TotalView"":1", init)

        Assert.Equal("1", Text("/SubmitCommentHandler.ashx", Form("type", "player", "id", id, "name", "admin", "msg", "好看 ""\" & vbLf & name, "pageSize", "10")))
        Assert.Contains("好看 \""\\\n" & name, Text("/playerCommentdataservice.ashx?type=player&page=1&pageSize=10&id=" & id))
        Assert.Equal("2", Text("/SubmitCommentHandler.ashx", Form("type", "player", "id", id, "name", "admin", "msg", "再看", "pageSize", "1")))
        Assert.Contains("{""pageCount"":2}", Text("/playerCommentdataservice.ashx?type=player&page=2&pageSize=1&id=" & id))

        Assert.Contains("""Name"":""" & name & """", Text("/playerdataservice.ashx?action=GetPageData&PageNo=1&oder=ID"))
        Assert.Matches("^\d+$", Text("/jinDu.ashx"))
    End Sub

    ''' <summary>Adds a media row by SQL (the BLL's log needs a web request) and answers its ID.</summary>
    Private Shared Function AddMedia(ByVal owner As String, ByVal name As String, ByVal approved As Boolean, ByVal album As Guid, ByVal views As Integer) As String
        Using c As New SqlClient.SqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings("LocalSqlServer").ConnectionString)
            c.Open()
            Dim cmd As New SqlClient.SqlCommand("INSERT INTO dbo.DT_Media_List (ID2, UserName, Name, AlbumID, TotalView, IsApproved, IsConverted) VALUES (@ID2, @UserName, @Name, @AlbumID, @TotalView, @IsApproved, 1); SELECT ID FROM dbo.DT_Media_List WHERE ID2 = @ID2", c)
            cmd.Parameters.AddWithValue("@ID2", Guid.NewGuid) : cmd.Parameters.AddWithValue("@UserName", owner) : cmd.Parameters.AddWithValue("@Name", name)
            cmd.Parameters.AddWithValue("@AlbumID", album) : cmd.Parameters.AddWithValue("@TotalView", views) : cmd.Parameters.AddWithValue("@IsApproved", approved)
            Return cmd.ExecuteScalar().ToString()
        End Using
    End Function

    <Fact>
    Public Sub PlayerPageRefusesAnUnapprovedPlayAndTakesAMembersCollectFriendAndPoint()
        Dim owner As String = "o" & Guid.NewGuid.ToString("N").Substring(0, 9)
        Dim p As String = "/PlayerHandler.ashx?type=player&id=" & AddMedia(owner, owner, False, Guid.Empty, 0)
        Assert.Equal("视频未审核,不能播放!", Text(p))
        Assert.Equal("True", Text(p & "&func=collect&username=admin&url=%2Fhtml%2Fplayer%2Fp.htm"))
        Assert.Equal("该视频您已经收藏过了!", Text(p & "&func=collect&username=admin&url=%2Fhtml%2Fplayer%2Fp.htm"))
        Assert.Equal("您不能添加自己为好友!", Text(p & "&func=friend&username=" & owner))
        Assert.Equal("True", Text(p & "&func=friend&username=admin"))
        Assert.Equal("True", Text(p & "&func=point&val=4&username=admin"))
        Assert.Equal("您已经对此视频打过分了!", Text(p & "&func=point&val=5&username=admin"))
        Assert.Contains("""Point"":4,""PointCount"":1", Text(p & "&func=init"))
    End Sub

    <Fact>
    Public Sub AlbumVideosArePagedAndOrderedThroughAml()
        Dim album As Guid = Guid.NewGuid
        For i = 1 To 17
            AddMedia("admin", "a" & i, True, album, i)
        Next
        Dim aml As String = "/aml.ashx?type=media&id=" & album.ToString()
        Assert.Equal("2", Text(aml & "&action=GetPageCount"))
        Assert.StartsWith("[{""Name"":""a17"",", Text(aml & "&action=GetPageData&PageNo=1&oder=TotalView"))
        Assert.StartsWith("[{""Name"":""a1"",", Text(aml & "&action=GetPageData&PageNo=2&oder=TotalView"))
    End Sub

End Class
