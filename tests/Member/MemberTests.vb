Imports System.Data.SqlClient
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' A member of the running site: registers and signs in through the front end, then uses the /My/
''' pages as a browser does.
''' </summary>
Friend Class SiteMember
    Inherits SiteClient
    Public Const P As String = "ctl00$ContentPlaceHolder1$"
    ''' <summary>
    ''' "m" plus 10 hex digits of a new GUID, so each instance registers a member that does not
    ''' exist yet.
    ''' </summary>
    Public ReadOnly Name As String = "m" & Guid.NewGuid().ToString("N").Substring(0, 10)

    Public Sub New()
        ' The handler is called by its path as spelled. Only the login reply is checked, so a
        ' failed registration shows up as a failed login.
        Send("/Regsiter.ashx", "type=register&UserName=" & Name & "&Nick=" & Name & "&Password=pass123456&Password2=pass123456&PasswordQuestion=question&PasswordAnswer=answer1&Email=" & Name & "@example.org")
        Assert.Contains("登录成功", Send("/login.ashx", "type=login&userName=" & Name & "&pwd=pass123456"))
    End Sub
End Class

Public Class MemberTests

    <Fact>
    Public Sub UploadThroughTheFileServerMakesMediaAndConvertRows()
        Dim m As New SiteMember
        Dim boundary = "----zv" & Guid.NewGuid().ToString("N")
        Dim body As New MemoryStream
        ' A hand-built multipart body: one file part named clip.mp4 holding eight fixed bytes,
        ' closed by the final boundary.
        Dim head = Encoding.UTF8.GetBytes("--" & boundary & vbCrLf & "Content-Disposition: form-data; name=""file""; filename=""clip.mp4""" & vbCrLf & "Content-Type: video/mp4" & vbCrLf & vbCrLf)
        body.Write(head, 0, head.Length)
        body.Write(New Byte() {0, 0, 0, 24, 102, 116, 121, 112}, 0, 8)
        Dim tail = Encoding.UTF8.GetBytes(vbCrLf & "--" & boundary & "--" & vbCrLf)
        body.Write(tail, 0, tail.Length)
        m.Send("/FileServer/Upload.axd?returnurl=" & Uri.EscapeDataString(SiteMember.Site & "/Upload.axd"), Nothing, "multipart/form-data; boundary=" & boundary, body.ToArray())
        ' The file server redirects back with files= in the query. Everything after it must be 32
        ' hex digits plus .mp4.
        Dim files = m.Location.Substring(m.Location.IndexOf("files=") + 6)
        Assert.Matches("^[0-9a-f]{32}\.mp4$", files)
        Assert.Contains("__doSubmit('" & files & "')", m.Send(m.Location))

        ' Posts what __doSubmit would: the form as event target and the stored file name as
        ' argument. second=7 must end up as the queued convert row's ImageTime.
        Assert.Contains("上传成功", m.PostBack("/My/Upload2.aspx", "__EVENTTARGET=aspnetForm", "__EVENTARGUMENT=" & files,
            SiteMember.P & "txtName=clip", SiteMember.P & "selChannel=" & Guid.Empty.ToString(), SiteMember.P & "selAlbum=" & Guid.Empty.ToString(), SiteMember.P & "second=7"))
        ' The first 32 characters drop ".mp4", since the media row stores name and extension
        ' separately.
        Dim fileName = files.Substring(0, 32)
        Assert.Equal(m.Name, SiteMember.Sql("SELECT UserName FROM DT_Media_List WHERE FileName = @p0 AND FileExt = '.mp4'", fileName))
        Assert.Equal(7, CInt(SiteMember.Sql("SELECT ImageTime FROM DT_Media_Convert WHERE FileName = @p0 AND IsConverted = 0", fileName)))
        Assert.Contains("clip<br", m.Send("/My/MyUserVideos.aspx"))
        ' Only the owner deletes the video.
        Dim id = SiteMember.Sql("SELECT ID FROM DT_Media_List WHERE FileName = @p0", fileName).ToString()
        ' A new member asking to delete someone else's video gets false; the owner gets true and
        ' the row is gone.
        Assert.Contains("""value"":false", New SiteMember().Ajax("MyUserVideos", "DelMedia", "[" & id & "]"))
        Assert.Contains("""value"":true", m.Ajax("MyUserVideos", "DelMedia", "[" & id & "]"))
        Assert.Equal(0, CInt(SiteMember.Sql("SELECT COUNT(*) FROM DT_Media_List WHERE FileName = @p0", fileName)))
    End Sub

    <Fact>
    Public Sub AlbumsAreAddedAndDeletedOnlyWhenEmpty()
        Dim m As New SiteMember
        Dim chan = Guid.NewGuid()
        SiteMember.Sql("INSERT INTO DT_Media_Channels (ID, Name) VALUES (@p0, @p1)", chan, "c" & m.Name)
        Assert.Contains("添加成功", m.PostBack("/My/MyAlbumAdd.aspx", SiteMember.P & "txtAlbName=a" & m.Name, SiteMember.P & "rpdChan=" & chan.ToString(),
            SiteMember.P & "txtImgUrl=", SiteMember.P & "txtTag=t", SiteMember.P & "txtDetail=d", SiteMember.P & "imgbtUpdate.x=1", SiteMember.P & "imgbtUpdate.y=1"))
        Dim id = SiteMember.Sql("SELECT ID FROM DT_Media_Albums WHERE UserName = @p0", m.Name).ToString()
        Assert.Contains("a" & m.Name, m.Send("/My/MyAlbum.aspx"))
        ' A media row in the album makes the owner's delete fail. After it is removed, another
        ' member is still refused and only the owner succeeds.
        SiteMember.Sql("INSERT INTO DT_Media_List (ID2, UserName, AlbumID) VALUES (@p0, @p1, @p2)", Guid.NewGuid(), m.Name, New Guid(id))
        Assert.Contains("""value"":false", m.Ajax("MyAlbum", "DelAlm", "[""" & id & """,false]"))
        SiteMember.Sql("DELETE FROM DT_Media_List WHERE UserName = @p0", m.Name)
        Assert.Contains("""value"":false", New SiteMember().Ajax("MyAlbum", "DelAlm", "[""" & id & """,false]"))
        Assert.Contains("""value"":true", m.Ajax("MyAlbum", "DelAlm", "[""" & id & """,false]"))
        Assert.Equal(0, CInt(SiteMember.Sql("SELECT COUNT(*) FROM DT_Media_Albums WHERE UserName = @p0", m.Name)))
    End Sub

    ''' <summary>db/ seeds the HD channels: the HD album form lists them and saves the album in one.</summary>
    <Fact>
    Public Sub HDAlbumIsAddedInASeededHDChannel()
        Dim m As New SiteMember
        ' No channel is posted. The assert requires the saved HD album to join an HD channel row.
        Assert.Contains("添加成功", m.PostBack("/My/MyAlbumAdd.aspx", SiteMember.P & "chkIsHD=on", SiteMember.P & "txtAlbName=h" & m.Name, SiteMember.P & "txtImgUrl=",
            SiteMember.P & "txtTag=t", SiteMember.P & "txtDetail=d", SiteMember.P & "imgbtUpdate.x=1", SiteMember.P & "imgbtUpdate.y=1"))
        Assert.NotNull(SiteMember.Sql("SELECT c.Name FROM DT_HDMedia_Albums a JOIN DT_HDMedia_Channels c ON c.ID = a.ChannelID WHERE a.UserName = @p0", m.Name))
    End Sub

    <Fact>
    Public Sub ReplyGoesToTheSenderAndMessagesAreDeleted()
        Dim m As New SiteMember
        Dim first = Guid.NewGuid(), second = Guid.NewGuid()
        For Each id In {first, second}
            SiteMember.Sql("INSERT INTO DT_Messages (ID, Title, Context, SendUserName, ReceiveUserName) VALUES (@p0, 'hello', 'text', 'admin', @p1)", id, m.Name)
        Next
        Assert.Contains("hello", m.Send("/My/Message.aspx?id=" & first.ToString()))
        ' The reply postback redirects to the compose page with t=r and the first message's ID.
        ' Sending there must record the member as sender, admin as receiver and the first message
        ' as ParentID.
        m.PostBack("/My/Message.aspx?id=" & first.ToString(), SiteMember.P & "receive=reply")
        Assert.Contains("/My/AddMessage.aspx?t=r&id=" & first.ToString(), m.Location)
        Assert.Contains("发送成功", m.PostBack(m.Location, SiteMember.P & "txtTitle=re", SiteMember.P & "txtContext=answer", SiteMember.P & "btnSend=send"))
        Assert.Equal("admin", SiteMember.Sql("SELECT ReceiveUserName FROM DT_Messages WHERE SendUserName = @p0 AND ParentID = @p1", m.Name, first))
        ' DelMsgs takes one argument, a JSON array of IDs, and deletes both messages in a single
        ' call.
        Assert.Contains("""value"":true", m.Ajax("MessageList", "DelMsgs", "[[""" & first.ToString() & """,""" & second.ToString() & """]]"))
        Assert.Equal(0, CInt(SiteMember.Sql("SELECT COUNT(*) FROM DT_Messages WHERE ReceiveUserName = @p0", m.Name)))
    End Sub

    <Fact>
    Public Sub MessageIsSentFromTheReceiversSpace()
        Dim sender As New SiteMember, receiver As New SiteMember
        ' The "send message" link on the receiver's space page is relative, hence the "/My/"
        ' prefix when posting to it.
        Dim url = Regex.Match(sender.Send("/My/Member.aspx?UserName=" & receiver.Name), "href=""(AddMessage\.aspx\?UserName=[^""]+)"">发短消息").Groups(1).Value
        Assert.Contains("发送成功", sender.PostBack("/My/" & url, SiteMember.P & "txtTitle=hi", SiteMember.P & "txtContext=text", SiteMember.P & "btnSend=send"))
        Assert.Equal(sender.Name, SiteMember.Sql("SELECT SendUserName FROM DT_Messages WHERE ReceiveUserName = @p0 AND Title = 'hi'", receiver.Name))
    End Sub

    <Fact>
    Public Sub UploaderItemsKeepTheirOwnPathsAfterADelete()
        Dim m As New SiteMember
        Dim boundary = "----zv" & Guid.NewGuid().ToString("N")
        Dim body As New StringBuilder
        For Each name In {"a.gif", "b.gif"}
            body.Append("--" & boundary & vbCrLf & "Content-Disposition: form-data; name=""" & name & """; filename=""" & name & """" & vbCrLf & vbCrLf & "GIF89a" & vbCrLf)
        Next
        ' Posts two parts to the uploader, each carrying only a GIF header string. The profile
        ' page must then list two updel links.
        m.Send("/Uploader.axd?uploadId=1&t=images", Nothing, "multipart/form-data; boundary=" & boundary, Encoding.UTF8.GetBytes(body.ToString() & "--" & boundary & "--" & vbCrLf))
        Dim files = Regex.Matches(m.Send("/My/UserInfo.aspx"), "updel(/Uploads/[^&]+)&#39;")
        Assert.Equal(2, files.Count)
        ' The postback targets the uploader panel with "updel" plus the first path, which deletes
        ' that image.
        Dim page = m.PostBack("/My/UserInfo.aspx", "__EVENTTARGET=" & SiteMember.P & "UploaderPanel", "__EVENTARGUMENT=updel" & files(0).Groups(1).Value)
        ' The deleted image is gone from the list, and from the remaining item's select and hover script.
        Assert.DoesNotContain(files(0).Groups(1).Value, page)
        Assert.Contains("__show(this,&#39;" & files(1).Groups(1).Value, page)
    End Sub

    <Fact>
    Public Sub FavouriteIsDeletedThroughAjax()
        Dim m As New SiteMember
        Dim id = Guid.NewGuid()
        SiteMember.Sql("INSERT INTO DT_Pack (ID, Title, Url, UserName) VALUES (@p0, 'fav', '/html/x.htm', @p1)", id, m.Name)
        Assert.Contains("/html/x.htm", m.Send("/My/MyProfile.aspx"))
        ' A favourite inserted straight into the table. Another member's delete returns false and
        ' the owner's returns true.
        Assert.Contains("""value"":false", New SiteMember().Ajax("MyProfile", "Delpa", "[""" & id.ToString() & """]"))
        Assert.Contains("""value"":true", m.Ajax("MyProfile", "Delpa", "[""" & id.ToString() & """]"))
        Assert.Equal(0, CInt(SiteMember.Sql("SELECT COUNT(*) FROM DT_Pack WHERE UserName = @p0", m.Name)))
    End Sub

    <Fact>
    Public Sub VisitToAnotherMembersSpaceIsRecorded()
        Dim host As New SiteMember, visitor As New SiteMember
        visitor.Send("/My/Member.aspx?UserName=" & host.Name)
        ' One visit leaves exactly one row for the host and visitor pair, and the host's own space
        ' then links to the visitor.
        Assert.Equal(1, CInt(SiteMember.Sql("SELECT COUNT(*) FROM DT_Passport_VisitList WHERE HostName = @p0 AND VisitorName = @p1", host.Name, visitor.Name)))
        Assert.Contains("UserName=" & visitor.Name, host.Send("/My/Member.aspx"))
        ' Opening one's own space as a named user must record no visit.
        visitor.Send("/My/Member.aspx?UserName=" & visitor.Name)
        Assert.Equal(0, CInt(SiteMember.Sql("SELECT COUNT(*) FROM DT_Passport_VisitList WHERE HostName = @p0", visitor.Name)))
    End Sub

End Class
