Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' The web site's jobs through the running site.
''' </summary>
Public Class SiteTests

    ''' <summary>
    ''' xUnit makes a new SiteTests instance for each test, so each test starts with its own cookie
    ''' container and signs in afresh.
    ''' </summary>
    Private ReadOnly Browser As New SiteClient()

    ''' <summary>
    ''' Reads __VIEWSTATE from a GET of the page, or "" if there is none, and posts it back. The
    ''' btnSubmit.x and btnSubmit.y pair is how an image button reports a click in a WebForms
    ''' postback.
    ''' </summary>
    Private Function PostLogin(ByVal pwd As String) As HttpWebResponse
        Dim page As String = Browser.Send("/Login.aspx")
        Dim viewState As String = Regex.Match(page, "id=""__VIEWSTATE"" value=""([^""]*)""").Groups(1).Value
        Return Browser.Open("/Login.aspx", SiteClient.Form("__VIEWSTATE", viewState, "txtUserName", "admin", "txtPwd", pwd, "btnSubmit.x", "3", "btnSubmit.y", "3"))
    End Function

    <Fact>
    Public Sub AdministratorSignsInSeesTheFramesAndSignsOut()
        ' A refused password re-renders the login page with 200 rather than redirecting.
        Using wrong = PostLogin("wrong-password")
            Assert.Equal(HttpStatusCode.OK, wrong.StatusCode)
            Assert.Equal("text/html; charset=utf-8", wrong.ContentType)
        End Using
        ' The right password answers with a redirect instead, because AllowAutoRedirect is off,
        ' and leaves the passport cookie in Browser.Cookies for the requests that follow.
        Using r = PostLogin("admin888")
            Assert.Equal(HttpStatusCode.Found, r.StatusCode)
            Assert.Equal("/Management/Default.aspx", r.Headers("Location"))
            Assert.NotNull(Browser.Cookies.GetCookies(New Uri(SiteClient.Site))("ZenvanexPassport"))
        End Using
        Assert.Contains("FrameLeft.aspx", Browser.Send("/Management/Default.aspx"))
        Assert.Contains("/Management/Media/MediaList.aspx", Browser.Send("/Management/FrameLeft.aspx"))
        Dim top As String = Browser.Send("/Management/FrameTop.aspx")
        Dim viewState As String = Regex.Match(top, "id=""__VIEWSTATE"" value=""([^""]*)""").Groups(1).Value
        ' The postback names LinkButton1 as the event target, which is how WebForms raises the
        ' sign-out link's click.
        Using r = Browser.Open("/Management/FrameTop.aspx", SiteClient.Form("__VIEWSTATE", viewState, "__EVENTTARGET", "LinkButton1", "__EVENTARGUMENT", ""))
            Assert.StartsWith("/Errors.aspx?v=3", r.Headers("Location"))
        End Using
        ' After sign-out, the management page redirects to Login, so the passport no longer signs
        ' the browser in.
        Using r = Browser.Open("/Management/Default.aspx")
            Assert.Equal("/Login.aspx", r.Headers("Location"))
        End Using
    End Sub

    <Fact>
    Public Sub MemberRegistersAndSignsIn()
        Dim name As String = "u" & Guid.NewGuid.ToString("N").Substring(0, 12)
        Dim fields As String = SiteClient.Form("UserName", name, "Nick", name, "Password", "secret123", "Password2", "secret123", "PasswordQuestion", "question", "PasswordAnswer", "answer", "Email", name & "@example.com")
        ' The same availability query answers True before registration and False after it.
        Assert.Contains("""status"":""True""", Browser.Send("/Regsiter.ashx?type=username&UserName=" & name))
        Assert.Contains("""msg"":""注册成功"",""status"":""True""", Browser.Send("/Regsiter.ashx", "type=register&" & fields))
        Assert.Contains("""status"":""False""", Browser.Send("/Regsiter.ashx?type=username&UserName=" & name))
        Assert.DoesNotContain("登录成功", Browser.Send("/login.ashx", SiteClient.Form("type", "login", "userName", name, "pwd", "wrong123")))
        Dim login As String = Browser.Send("/login.ashx", SiteClient.Form("type", "login", "userName", name, "pwd", "secret123"))
        Assert.Contains("登录成功", login)
        Assert.Contains("""username"":""" & name & """", Browser.Send("/Authenticate.ashx"))
    End Sub

    <Fact>
    Public Sub PlayCommentSearchAndListsOfAMedia()
        Dim name As String = "m" & Guid.NewGuid.ToString("N").Substring(0, 9)
        Dim id As String = AddMedia("admin", name, True, Guid.Empty, 0)
        Assert.Contains("{""ID"":""" & id & """,""Name"":""" & name & """", Browser.Send("/Search.aspx?searchType=media&q=" & name & "&page=1&pageSize=10"))

        Assert.Equal("success", Browser.Send("/PlayerHandler.ashx?type=player&id=" & id))
        Assert.Equal("1", Browser.Send("/PlayerHandler.ashx?type=player&func=ding&id=" & id))
        Dim init As String = Browser.Send("/PlayerHandler.ashx?type=player&func=init&id=" & id)
        Assert.Contains("""Dig"":1", init)
        Assert.Contains("""TotalView"":1", init)
        ' A view in a new week restarts the week count, also after a view late on the Sunday before.
        Dim lastSunday As Date = Date.Today.AddDays(-((Date.Today.DayOfWeek + 6) Mod 7) - 1).AddSeconds(86399)
        ' lastSunday is 23:59:59 on the Sunday before this week's Monday: (DayOfWeek + 6) Mod 7
        ' counts days since Monday, and one more day goes back to Sunday. On a Wednesday, (3+6)
        ' Mod 7 = 2, minus 1 gives AddDays(-3). On a Sunday it is 6, giving AddDays(-7).
        SiteClient.Sql("UPDATE dbo.DT_Media_List SET WeekView = 5, LastView = @p0 WHERE ID = @p1", lastSunday, id)
        Assert.Equal("success", Browser.Send("/PlayerHandler.ashx?type=player&id=" & id))
        Assert.Equal(1, CInt(SiteClient.Sql("SELECT WeekView FROM dbo.DT_Media_List WHERE ID = @p0", id)))
        ' INSERT and SELECT run in one batch. The INSERT returns no result set, so ExecuteScalar
        ' answers the new row's ID from the SELECT.
        Dim hd As String = SiteClient.Sql("INSERT INTO dbo.DT_HDMedia_List (ID2, UserName, Name, IsApproved, IsConverted, WeekView, LastView) VALUES (@p0, 'admin', @p1, 1, 1, 5, @p2); SELECT ID FROM dbo.DT_HDMedia_List WHERE ID2 = @p0",
                                          Guid.NewGuid, name, lastSunday).ToString()
        Assert.Equal("success", Browser.Send("/PlayerHandler.ashx?type=hdplayer&id=" & hd))
        Assert.Equal(1, CInt(SiteClient.Sql("SELECT WeekView FROM dbo.DT_HDMedia_List WHERE ID = @p0", hd)))

        ' The comment holds a quote, a backslash and a line feed. The handler answers the comment
        ' count, "1" here.
        Assert.Equal("1", Browser.Send("/SubmitCommentHandler.ashx", SiteClient.Form("type", "player", "id", id, "name", "admin", "msg", "好看 ""\" & vbLf & name, "pageSize", "10")))
        ' In the JSON the quote, backslash and line feed come back escaped as \", \\ and \n.
        Assert.Contains("好看 \""\\\n" & name, Browser.Send("/playerCommentdataservice.ashx?type=player&page=1&pageSize=10&id=" & id))
        Assert.Equal("2", Browser.Send("/SubmitCommentHandler.ashx", SiteClient.Form("type", "player", "id", id, "name", "admin", "msg", "再看", "pageSize", "1")))
        ' Two comments with a page size of 1 give a page count of 2.
        Assert.Contains("{""pageCount"":2}", Browser.Send("/playerCommentdataservice.ashx?type=player&page=2&pageSize=1&id=" & id))

        Assert.Contains("""Name"":""" & name & """", Browser.Send("/playerdataservice.ashx?action=GetPageData&PageNo=1&oder=ID"))
        Assert.Matches("^\d+$", Browser.Send("/jinDu.ashx"))
    End Sub

    ''' <summary>Adds a media row by SQL (the BLL's log needs a web request) and answers its ID.</summary>
    Private Shared Function AddMedia(ByVal owner As String, ByVal name As String, ByVal approved As Boolean, ByVal album As Guid, ByVal views As Integer) As String
        ' ID2 is a fresh GUID that picks out the new row for the SELECT in the same batch.
        ' IsConverted is always 1, and only IsApproved follows the argument.
        Return SiteClient.Sql("INSERT INTO dbo.DT_Media_List (ID2, UserName, Name, AlbumID, TotalView, IsApproved, IsConverted) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, 1); SELECT ID FROM dbo.DT_Media_List WHERE ID2 = @p0",
                              Guid.NewGuid, owner, name, album, views, approved).ToString()
    End Function

    <Fact>
    Public Sub PlayerPageRefusesAnUnapprovedPlayAndTakesAMembersCollectFriendAndPoint()
        Dim owner As String = "o" & Guid.NewGuid.ToString("N").Substring(0, 9)
        ' The media is unapproved and is owned by a new name, so the member below is someone other
        ' than its owner.
        Dim p As String = "/PlayerHandler.ashx?type=player&id=" & AddMedia(owner, owner, False, Guid.Empty, 0)
        Assert.Equal("视频未审核,不能播放!", Browser.Send(p))
        ' The member is the signed-in one, not a name in the request.
        Dim m As New SiteMember
        Assert.Equal("True", m.Send(p & "&func=collect&url=%2Fhtml%2Fplayer%2Fp.htm"))
        ' A second collect of the same media is refused.
        Assert.Equal("该视频您已经收藏过了!", m.Send(p & "&func=collect&url=%2Fhtml%2Fplayer%2Fp.htm"))
        ' The member's own media is used here, so a friend request on it is refused as a request
        ' to add oneself.
        Assert.Equal("您不能添加自己为好友!", m.Send("/PlayerHandler.ashx?type=player&func=friend&id=" & AddMedia(m.Name, m.Name, False, Guid.Empty, 0)))
        Assert.Equal("True", m.Send(p & "&func=friend"))
        ' The friend row stores the signed-in member as UserName and the media's owner as
        ' FriendName.
        Assert.Equal(m.Name, SiteClient.Sql("SELECT UserName FROM DT_Friends WHERE FriendName = @p0", owner))
        Assert.Equal("True", m.Send(p & "&func=point&val=4"))
        Assert.Equal("您已经对此视频打过分了!", m.Send(p & "&func=point&val=5"))
        ' The rating is read through the anonymous Browser, showing that the member's single score
        ' of 4 is stored on the media.
        Assert.Contains("""Point"":4,""PointCount"":1", Browser.Send(p & "&func=init"))
    End Sub

    <Fact>
    Public Sub AlbumVideosArePagedAndOrderedThroughAml()
        Dim album As Guid = Guid.NewGuid
        ' Seventeen media in one album, with TotalView running from 1 to 17.
        For i = 1 To 17
            AddMedia("admin", "a" & i, True, album, i)
        Next
        Dim aml As String = "/aml.ashx?type=media&id=" & album.ToString()
        ' Two pages for 17 rows means a page size from 9 to 16.
        Assert.Equal("2", Browser.Send(aml & "&action=GetPageCount"))
        Assert.StartsWith("[{""Name"":""a17"",", Browser.Send(aml & "&action=GetPageData&PageNo=1&oder=TotalView"))
        ' With descending TotalView, page 1 starts at a17. For page 2 to start at a1, it can hold
        ' only that row, which fits a page size of 16.
        Assert.StartsWith("[{""Name"":""a1"",", Browser.Send(aml & "&action=GetPageData&PageNo=2&oder=TotalView"))
    End Sub

End Class
