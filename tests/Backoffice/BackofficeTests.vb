Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' The back office on the running site, signed in as the administrator of db/: each job as a user does it,
''' through the page's form or its Ajax call.
''' </summary>
Public Class BackofficeTests

    ''' <summary>
    ''' One signed-in client per test class instance. xUnit builds a new instance for each Fact, so
    ''' every test signs in again and works on its own cookies.
    ''' </summary>
    Private ReadOnly Admin As New SiteClient()

    ''' <summary>
    ''' Signs in by posting the login form the way a browser submits an image button, with its .x
    ''' and .y coordinates. The test then asserts the redirect target recorded in Location, so no
    ''' test starts unless the administrator's login succeeded.
    ''' </summary>
    Public Sub New()
        Admin.PostBack("/Login.aspx", "txtUserName=admin", "txtPwd=admin888", "btnSubmit.x=1", "btnSubmit.y=1")
        Assert.Equal("/Management/Default.aspx", Admin.Location)
    End Sub

    ''' <summary>
    ''' Appends the first 10 hex digits of a new GUID's "N" form to the prefix, e.g. "ch" plus 10
    ''' characters. Runs against the same database then never meet a name they already created.
    ''' </summary>
    Private Shared Function Unique(ByVal prefix As String) As String
        Return prefix & Guid.NewGuid.ToString("N").Substring(0, 10)
    End Function

    ''' <summary>
    ''' Each step feeds the next: the new channel's ID is read off the list page, the album is
    ''' created in that channel, and the album's ID is read off its list to open the edit form.
    ''' </summary>
    <Fact>
    Public Sub ChannelAndAlbumAddedListedAndEdited()
        Dim channel As String = Unique("ch")
        Assert.Contains("添加成功", Admin.PostBack("/Management/AddMediaChannels.aspx", "txtName=" & channel, "txtImgUrl=/Uploads/admin/images/c.png",
            "txtNumber=1", "ShowHome=1", "IsBest=0", "ddrParent=00000000-0000-0000-0000-000000000000",
            "ddrAds=1d0e5b7a-3c2f-4a18-9e6d-5b4a3c2d1e01", "btnSumbit.x=1", "btnSumbit.y=1"))
        Dim list As String = Admin.Send("/Management/MediaChannelsList.aspx")
        ' Takes the GUID from the value of the input that sits right before the cell holding the
        ' channel name. Group 1 is empty when no row matches, so the next assert catches a missing
        ' channel.
        Dim channelID As String = Regex.Match(list, "value=""([-0-9a-f]+)"" />\s*</td>\s*<td>" & channel & "</td>").Groups(1).Value
        Assert.NotEqual("", channelID)

        Dim album As String = Unique("al")
        ' Posts the same album form each time with only the owner changed. The first call names a
        ' user built from the unique album name, which cannot exist, and must get the unknown-user
        ' message. The call with "admin" must succeed.
        Dim add = Function(user As String) Admin.PostBack("/Management/MediaAlbums/AddMediaAlbums.aspx", "txtAlbName=" & album, "txtImgUrl=/a.png",
            "rpdChan=" & channelID, "IsApproved=1", "IsBest=0", "txtUserName=" & user, "btnSumbit.x=1", "btnSumbit.y=1")
        Assert.Contains("该用户不存在", add("nobody" & album))
        Assert.Contains("添加成功", add("admin"))
        ' The list is filtered by the unique album name, so the first UpdateMediaAlbums link found
        ' belongs to the new album.
        list = Admin.Send("/Management/MediaAlbums/MediaAlbumsList.aspx?selceWhere=0&Name=" & album)
        Dim albumID As String = Regex.Match(list, "UpdateMediaAlbums.aspx\?id=([-0-9a-f]+)").Groups(1).Value
        Assert.Contains("<td>" & album & "</td>", list)

        ' The edit form as it opens (owner included) saves.
        Dim edit As String = "/Management/MediaAlbums/UpdateMediaAlbums.aspx?id=" & albumID
        Dim form As String = Admin.Send(edit)
        ' The pattern expects the value attribute to come before name="txtUserName" in the
        ' rendered input. An empty group would make the owner check fail.
        Dim owner As String = Regex.Match(form, "value=""([^""]*)"" name=""txtUserName""").Groups(1).Value
        Assert.Equal("admin", owner)
        ' Saves the form exactly as it opened, with the owner it showed, while renaming to album &
        ' "x" and switching IsBest. The list is then searched by the old name, which must still
        ' find the renamed album, since the old name is a prefix of the new one.
        Assert.Contains("更新成功", Admin.PostBack(edit, "txtID=" & albumID, "txtAlbName=" & album & "x", "txtImgUrl=/a.png", "rpdChan=" & channelID,
            "IsApproved=1", "IsBest=1", "txtUserName=" & owner, "btnSumbit.x=1", "btnSumbit.y=1"))
        Assert.Contains("<td>" & album & "x</td>", Admin.Send("/Management/MediaAlbums/MediaAlbumsList.aspx?selceWhere=0&Name=" & album))
    End Sub

    <Fact>
    Public Sub AdAddedWithDatesAndUpdatedUnderItsOwnName()
        Dim name As String = Unique("ad")
        Assert.Contains("添加成功", Admin.PostBack("/Management/AddAds.aspx", "txtAdsName=" & name, "txtAdsPath=/ads/a.flv", "ddlType=1",
            "txtShowTime=7", "txtStartTime=2030-01-02", "txtEndTime=2030-03-04", "ImageButton1.x=1", "ImageButton1.y=1"))
        ' Singleline lets . cross line breaks. The tempered group (?:(?!</tr>).)*? stops the match
        ' from leaving the name's row before the start and end date cells are found. The lazy .*?
        ' then runs on to the first UpdateAds link, whose ID is group 1.
        Dim row As Match = Regex.Match(Admin.Send("/Management/MediaAdsList.aspx"), "<td>" & name & "</td>(?:(?!</tr>).)*?<td>2030-01-02</td>\s*<td>2030-03-04</td>.*?UpdateAds.aspx\?ID=([-0-9a-f]+)", RegexOptions.Singleline)
        Assert.True(row.Success)
        Dim edit As String = "/Management/UpdateAds.aspx?ID=" & row.Groups(1).Value
        Assert.Contains("更新成功", Admin.PostBack(edit, "txtAdsName=" & name, "txtAdsPath=/ads/b.flv", "ddlType=2", "txtShowTime=9",
            "txtStartTime=2030-05-06", "txtEndTime=2030-07-08", "ImageButton1.x=1", "ImageButton1.y=1"))
        ' Checks the cells in order after the update: name, new path, the type label shown for
        ' ddlType=2, show time 9, then the new start date.
        Assert.Matches("<td>" & name & "</td>\s*<td>/ads/b.flv</td>\s*<td>文件广告</td>\s*<td>9</td>\s*<td>2030-05-06</td>", Admin.Send("/Management/MediaAdsList.aspx"))
        ' Renaming the same ad to another ad's name must be refused with the already-exists
        ' message. The test posts no dates here.
        Assert.Contains("广告名已经存在", Admin.PostBack(edit, "txtAdsName=默认广告", "txtAdsPath=/x", "ddlType=0", "txtShowTime=1", "ImageButton1.x=1", "ImageButton1.y=1"))
    End Sub

    <Fact>
    Public Sub RoleAddedThenDeletedByAjax()
        Dim name As String = Unique("role")
        ' Controls sit inside the master page's content placeholder, so the posted field names
        ' must carry this naming-container prefix to reach them.
        Const P As String = "ctl00$ContentPlaceHolder1$"
        Assert.Contains("添加成功", Admin.PostBack("/Management/RoleAdd.aspx", P & "txtRoleName=" & name, P & "chkIsSys=on", P & "btnSumbit.x=1", P & "btnSumbit.y=1"))
        ' chkIsSys=on makes the role appear in the IsSys=1 list with the "是" cell. The GUID is
        ' taken from the delRole call in the same row.
        Dim row As Match = Regex.Match(Admin.Send("/Management/RoleList.aspx?IsSys=1"), "<td>" & name & "</td>\s*<td><span[^>]*>是</span></td>\s*<td><a [^>]*delRole\('([-0-9a-f]+)'\)")
        Assert.True(row.Success)
        ' The role GUID goes as a one-element JSON array, and success shows as "value":true in the
        ' reply.
        Assert.Contains("""value"":true", Admin.Ajax("RoleList", "DelRole", "[""" & row.Groups(1).Value & """]"))
        Assert.DoesNotContain("<td>" & name & "</td>", Admin.Send("/Management/RoleList.aspx"))
    End Sub

    <Fact>
    Public Sub UserAddedKeepsTheAdministratorSignedInThenLockedByAjax()
        Dim name As String = Unique("u")
        Const P As String = "ctl00$ContentPlaceHolder1$"
        ' The Province and City field names post P followed by the client-ID form of the name, as
        ' the page renders them. The edit page must later echo both values back in setValue.
        Assert.Contains("注册成功", Admin.PostBack("/Management/UserAdd.aspx", P & "txtUserName=" & name, P & "txtNick=" & name, P & "txtPwd=secret123",
            P & "txtPwd2=secret123", P & "txtQus=question", P & "txtAns=answer", P & "txtEmail=" & name & "@example.com",
            P & "ctl00_ContentPlaceHolder1_Province=北京", P & "ctl00_ContentPlaceHolder1_City=海淀", P & "radGender=1",
            P & "calBirthday=1990-01-02", P & "btnSumbit.x=1", P & "btnSumbit.y=1"))
        ' Still the administrator: the user list opens and holds the new user.
        Dim id As String = Regex.Match(Admin.Send("/Management/UserList.aspx?UserName=" & name), "lockUser\(&#39;([-0-9a-f]+)&#39;,true\)").Groups(1).Value
        Assert.NotEqual("", id)
        Assert.Contains("setValue(""北京"",""海淀"")", Admin.Send("/Management/UserInfoUpdate.aspx?ID=" & id))
        ' LockUser takes the ID and true. Once locked, the IsLock=1 list offers the reverse call
        ' with false for the same ID.
        Assert.Contains("""value"":true", Admin.Ajax("UserList", "LockUser", "[""" & id & """,true]"))
        Assert.Contains("lockUser(&#39;" & id & "&#39;,false)", Admin.Send("/Management/UserList.aspx?IsLock=1"))
    End Sub


    <Fact>
    Public Sub MediaApprovedByAjaxAndFailedConversionApprovedByItsID2()
        ' Rows as an upload leaves them: type 2 is approved from the list at once, type 1 once
        ' converted (here: failed, IsConverted 4).
        Dim ids As New List(Of Integer)
        Dim id2 As Guid
        ' Counts down, so ids(0) is the type 2 row and ids(1) the type 1 row. id2 keeps the last
        ' ID2 generated, which is the type 1 row's, and only that row gets a DT_Media_Convert
        ' entry.
        For mediaType As Integer = 2 To 1 Step -1
            Dim file As String = Unique("f")
            id2 = Guid.NewGuid
            SiteClient.Sql("INSERT INTO DT_Media_List (ID2, UserName, Name, FileName, MediaType) VALUES (@p0, N'admin', @p1, @p1, @p2)", id2, file, mediaType)
            ' The insert returns nothing, so the identity ID is read back by the unique file name.
            ids.Add(CInt(SiteClient.Sql("SELECT ID FROM DT_Media_List WHERE FileName = @p0", file)))
        Next
        SiteClient.Sql("INSERT INTO DT_Media_Convert (ID, IsConverted) VALUES (@p0, 4)", id2)
        Dim approved = Function(id As Integer) CBool(SiteClient.Sql("SELECT IsApproved FROM DT_Media_List WHERE ID = @p0", id))

        ' The unapproved list (IsApp=false) must offer the approve call for the type 2 row, keyed
        ' by its integer ID.
        Assert.Contains("isappMedia(&#39;" & ids(0) & "&#39;,true)", Admin.Send("/Management/Media/MediaList.aspx?sele=1&IsApp=false"))
        Assert.Contains("""value"":true", Admin.Ajax("MediaList", "isappMedia", "[""" & ids(0) & """,true]"))
        Assert.True(approved(ids(0)))

        ' The type 1 row is approved through Converted keyed by ID2, not ID. Afterwards its list
        ' row is approved and its convert row moves from 4 to 3.
        Assert.Contains("Converted(&#39;" & id2.ToString() & "&#39;)", Admin.Send("/Management/Media/MediaList.aspx"))
        Assert.Contains("""value"":true", Admin.Ajax("MediaList", "Converted", "[""" & id2.ToString() & """]"))
        Assert.True(approved(ids(1)))
        Assert.Equal(3, CInt(SiteClient.Sql("SELECT IsConverted FROM DT_Media_Convert WHERE ID = @p0", id2)))
    End Sub

End Class
