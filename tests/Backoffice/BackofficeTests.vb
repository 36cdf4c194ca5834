Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' The back office on the running site (test.sh starts it on 127.0.0.1:8080, or SITE_PORT), signed in as the
''' administrator of db/: each job as a user does it, through the page's form or its Ajax call.
''' </summary>
Public Class BackofficeTests

    Private ReadOnly Site As String = "http://127.0.0.1:" & If(Environment.GetEnvironmentVariable("SITE_PORT"), "8080")
    Private ReadOnly Cookies As New CookieContainer()

    Public Sub New()
        Dim page As String = Post("/Login.aspx", "txtUserName=admin", "txtPwd=admin888", "btnSubmit.x=1", "btnSubmit.y=1")
        Assert.Contains("frameset", page)
    End Sub

    Private Function Send(ByVal url As String, Optional ByVal body As String = Nothing) As String
        Dim request As HttpWebRequest = CType(WebRequest.Create(Site & url), HttpWebRequest)
        request.CookieContainer = Cookies
        If body IsNot Nothing Then
            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"
            Dim data As Byte() = Encoding.UTF8.GetBytes(body)
            Using s = request.GetRequestStream()
                s.Write(data, 0, data.Length)
            End Using
        End If
        Using response = request.GetResponse(), reader As New IO.StreamReader(response.GetResponseStream(), Encoding.UTF8)
            Return reader.ReadToEnd()
        End Using
    End Function

    ''' <summary>Opens the page, then posts its form: its hidden fields and the given name=value pairs.</summary>
    Private Function Post(ByVal url As String, ByVal ParamArray fields As String()) As String
        Dim page As String = Send(url)
        Dim body As New List(Of String)
        For Each m As Match In Regex.Matches(page, "<input type=""hidden"" name=""(__[A-Z]+)"" id=""[^""]*"" value=""([^""]*)""")
            body.Add(m.Groups(1).Value & "=" & Uri.EscapeDataString(WebUtility.HtmlDecode(m.Groups(2).Value)))
        Next
        For Each f As String In fields
            Dim i As Integer = f.IndexOf("="c)
            body.Add(Uri.EscapeDataString(f.Substring(0, i)) & "=" & Uri.EscapeDataString(f.Substring(i + 1)))
        Next
        Return Send(url, String.Join("&", body))
    End Function

    ''' <summary>The page's AjaxMethod through the Ajax handler, as its proxy calls it; the JSON answer.</summary>
    Private Function Ajax(ByVal page As String, ByVal method As String, ByVal args As String) As String
        Return Send("/ajax/Zenvanex.Website." & page & ",Zenvanex.Website.ashx", "_method=" & method & "&_args=" & Uri.EscapeDataString(args))
    End Function

    Private Shared Function Unique(ByVal prefix As String) As String
        Return prefix & Guid.NewGuid.ToString("N").Substring(0, 10)
    End Function

    <Fact>
    Public Sub ChannelAndAlbumAddedListedAndEdited()
        Dim channel As String = Unique("ch")
        Assert.Contains("添加成功", Post("/Management/AddMediaChannels.aspx", "txtName=" & channel, "txtImgUrl=/Uploads/admin/images/c.png",
            "txtNumber=1", "ShowHome=1", "IsBest=0", "ddrParent=00000000-0000-0000-0000-000000000000",
            "ddrAds=1d0e5b7a-3c2f-4a18-9e6d-5b4a3c2d1e01", "btnSumbit.x=1", "btnSumbit.y=1"))
        Dim list As String = Send("/Management/MediaChannelsList.aspx")
        Dim channelID As String = Regex.Match(list, "value=""([-0-9a-f]+)"" />\s*</td>\s*<td>" & channel & "</td>").Groups(1).Value
        Assert.NotEqual("", channelID)

        Dim album As String = Unique("al")
        Dim add = Function(user As String) Post("/Management/MediaAlbums/AddMediaAlbums.aspx", "txtAlbName=" & album, "txtImgUrl=/a.png",
            "rpdChan=" & channelID, "IsApproved=1", "IsBest=0", "txtUserName=" & user, "btnSumbit.x=1", "btnSumbit.y=1")
        Assert.Contains("该用户不存在", add("nobody" & album))
        Assert.Contains("添加成功", add("admin"))
        list = Send("/Management/MediaAlbums/MediaAlbumsList.aspx?selceWhere=0&Name=" & album)
        Dim albumID As String = Regex.Match(list, "UpdateMediaAlbums.aspx\?id=([-0-9a-f]+)").Groups(1).Value
        Assert.Contains("<td>" & album & "</td>", list)

        ' The edit form as it opens (owner included) saves.
        Dim edit As String = "/Management/MediaAlbums/UpdateMediaAlbums.aspx?id=" & albumID
        Dim form As String = Send(edit)
        Dim owner As String = Regex.Match(form, "value=""([^""]*)"" name=""txtUserName""").Groups(1).Value
        Assert.Equal("admin", owner)
        Assert.Contains("更新成功", Post(edit, "txtID=" & albumID, "txtAlbName=" & album & "x", "txtImgUrl=/a.png", "rpdChan=" & channelID,
            "IsApproved=1", "IsBest=1", "txtUserName=" & owner, "btnSumbit.x=1", "btnSumbit.y=1"))
        Assert.Contains("<td>" & album & "x</td>", Send("/Management/MediaAlbums/MediaAlbumsList.aspx?selceWhere=0&Name=" & album))
    End Sub

    <Fact>
    Public Sub AdAddedWithDatesAndUpdatedUnderItsOwnName()
        Dim name As String = Unique("ad")
        Assert.Contains("添加成功", Post("/Management/AddAds.aspx", "txtAdsName=" & name, "txtAdsPath=/ads/a.flv", "ddlType=1",
            "txtShowTime=7", "txtStartTime=2030-01-02", "txtEndTime=2030-03-04", "ImageButton1.x=1", "ImageButton1.y=1"))
        Dim row As Match = Regex.Match(Send("/Management/MediaAdsList.aspx"), "<td>" & name & "</td>(?:(?!</tr>).)*?<td>2030-01-02</td>\s*<td>2030-03-04</td>.*?UpdateAds.aspx\?ID=([-0-9a-f]+)", RegexOptions.Singleline)
        Assert.True(row.Success)
        Dim edit As String = "/Management/UpdateAds.aspx?ID=" & row.Groups(1).Value
        Assert.Contains("更新成功", Post(edit, "txtAdsName=" & name, "txtAdsPath=/ads/b.flv", "ddlType=2", "txtShowTime=9",
            "txtStartTime=2030-05-06", "txtEndTime=2030-07-08", "ImageButton1.x=1", "ImageButton1.y=1"))
        Assert.Matches("<td>" & name & "</td>\s*<td>/ads/b.flv</td>\s*<td>文件广告</td>\s*<td>9</td>\s*<td>2030-05-06</td>", Send("/Management/MediaAdsList.aspx"))
        Assert.Contains("广告名已经存在", Post(edit, "txtAdsName=默认广告", "txtAdsPath=/x", "ddlType=0", "txtShowTime=1", "ImageButton1.x=1", "ImageButton1.y=1"))
    End Sub

    <Fact>
    Public Sub RoleAddedThenDeletedByAjax()
        Dim name As String = Unique("role")
        Const P As String = "ctl00$ContentPlaceHolder1$"
        Assert.Contains("添加成功", Post("/Management/RoleAdd.aspx", P & "txtRoleName=" & name, P & "chkIsSys=on", P & "btnSumbit.x=1", P & "btnSumbit.y=1"))
        Dim row As Match = Regex.Match(Send("/Management/RoleList.aspx?IsSys=1"), "<td>" & name & "</td>\s*<td><span[^>]*>是</span></td>\s*<td><a [^>]*delRole\('([-0-9a-f]+)'\)")
        Assert.True(row.Success)
        Assert.Contains("""value"":true", Ajax("RoleList", "DelRole", "[""" & row.Groups(1).Value & """]"))
        Assert.DoesNotContain("<td>" & name & "</td>", Send("/Management/RoleList.aspx"))
    End Sub

    <Fact>
    Public Sub UserAddedKeepsTheAdministratorSignedInThenLockedByAjax()
        Dim name As String = Unique("u")
        Const P As String = "ctl00$ContentPlaceHolder1$"
        Assert.Contains("注册成功", Post("/Management/UserAdd.aspx", P & "txtUserName=" & name, P & "txtNick=" & name, P & "txtPwd=secret123",
            P & "txtPwd2=secret123", P & "txtQus=question", P & "txtAns=answer", P & "txtEmail=" & name & "@example.com",
            P & "ctl00_ContentPlaceHolder1_Province=北京", P & "ctl00_ContentPlaceHolder1_City=海淀", P & "radGender=1",
            P & "calBirthday=1990-01-02", P & "btnSumbit.x=1", P & "btnSumbit.y=1"))
        ' Still the administrator: the user list opens and holds the new user.
        Dim id As String = Regex.Match(Send("/Management/UserList.aspx?UserName=" & name), "lockUser\(&#39;([-0-9a-f]+)&#39;,true\)").Groups(1).Value
        Assert.NotEqual("", id)
        Assert.Contains("setValue(""北京"",""海淀"")", Send("/Management/UserInfoUpdate.aspx?ID=" & id))
        Assert.Contains("""value"":true", Ajax("UserList", "LockUser", "[""" & id & """,true]"))
        Assert.Contains("lockUser(&#39;" & id & "&#39;,false)", Send("/Management/UserList.aspx?IsLock=1"))
    End Sub

    ''' <summary>A query on the site's own database (its App_Data/Config/System/ConnectionStrings.config).</summary>
    Private Shared Function Query(ByVal sql As String, ByVal ParamArray values As Object()) As Object
        Dim config As New System.Xml.XmlDocument()
        config.Load(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../006_ZenvanexWebsite/src/App_Data/Config/System/ConnectionStrings.config"))
        Using db As New SqlClient.SqlConnection(config.SelectSingleNode("//add[@name='LocalSqlServer']/@connectionString").Value)
            db.Open()
            Dim command As New SqlClient.SqlCommand(sql, db)
            For i As Integer = 0 To values.Length - 1
                command.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Return command.ExecuteScalar()
        End Using
    End Function

    <Fact>
    Public Sub MediaApprovedByAjaxAndFailedConversionApprovedByItsID2()
        ' Rows as an upload leaves them: type 2 is approved from the list at once, type 1 once
        ' converted (here: failed, IsConverted 4).
        Dim ids As New List(Of Integer)
        Dim id2 As Guid
        For mediaType As Integer = 2 To 1 Step -1
            Dim file As String = Unique("f")
            id2 = Guid.NewGuid
            Query("INSERT INTO DT_Media_List (ID2, UserName, Name, FileName, MediaType) VALUES (@p0, N'admin', @p1, @p1, @p2)", id2, file, mediaType)
            ids.Add(CInt(Query("SELECT ID FROM DT_Media_List WHERE FileName = @p0", file)))
        Next
        Query("INSERT INTO DT_Media_Convert (ID, IsConverted) VALUES (@p0, 4)", id2)
        Dim approved = Function(id As Integer) CBool(Query("SELECT IsApproved FROM DT_Media_List WHERE ID = @p0", id))

        Assert.Contains("isappMedia(&#39;" & ids(0) & "&#39;,true)", Send("/Management/Media/MediaList.aspx?sele=1&IsApp=false"))
        Assert.Contains("""value"":true", Ajax("MediaList", "isappMedia", "[""" & ids(0) & """,true]"))
        Assert.True(approved(ids(0)))

        Assert.Contains("Converted(&#39;" & id2.ToString() & "&#39;)", Send("/Management/Media/MediaList.aspx"))
        Assert.Contains("""value"":true", Ajax("MediaList", "Converted", "[""" & id2.ToString() & """]"))
        Assert.True(approved(ids(1)))
        Assert.Equal(3, CInt(Query("SELECT IsConverted FROM DT_Media_Convert WHERE ID = @p0", id2)))
    End Sub

End Class
