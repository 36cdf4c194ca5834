' Media records are queried and updated here: most methods build an ArrayList of SqlWhereParam
' filters and pass it, with a sort text, to the inherited select, count, scalar and paging
' helpers. Updating methods follow one pattern: they load a record by ID, change one or more
' fields, then save it with UpdateInstance(True). The ordering of calls matters, because the
' object must be assigned to Data (here or on Provider.Medias) before SelectSingleInstance or
' UpdateInstance runs. After a successful save, some methods also update album, channel, user or
' daily totals. Provider below keeps one shared instance and hands out new Media objects and the
' Medias service by name.
#Region " 媒资管理信息的服务信息类 "
Imports Zenvanex.DAL

Namespace Media

    ''' <summary>
    ''' Inherits the select, count, scalar, paging and update helpers used without qualification in
    ''' the methods below, all of which work on the current Data.
    ''' </summary>
    Public Class Medias
        Inherits InstancesBase
        ''' <summary>
        ''' Backing field for Data, also assigned directly by UpdateMediaCount and
        ''' UpdateCommentCountByID2; if it is Nothing, the getter creates an empty Media, so reading
        ''' Data never returns Nothing.
        ''' </summary>
        Private _media As Media
        Public Overrides Property Data() As Zenvanex.DAL.IData
            Get
                If _media Is Nothing Then
                    _media = New Media()
                End If
                Return _media
            End Get
            Set(ByVal value As Zenvanex.DAL.IData)
                ' DirectCast means assigning an IData that is not a Media throws
                ' InvalidCastException; assigning Nothing leaves the field empty until the next
                ' read.
                _media = DirectCast(value, Media)
            End Set
        End Property

        ''' <summary>
        ''' Forwards the record, log type and where text unchanged to the shared log provider.
        ''' </summary>
        Public Overrides Sub WriteLog(ByVal idate As Zenvanex.DAL.IData, ByVal type As Zenvanex.DAL.LogType, Optional ByVal where As String = "")
            Log.Provider.Logs.Write(idate, type, where)
        End Sub

#Region "得到频道名称 By 频道ID"
        ''' <summary>
        ''' A null or empty ID returns "" without a query; otherwise the Name column of the channel
        ''' with that ID is read through the channel service as text.
        ''' </summary>
        Public Function GetChannelName(ByVal channelID As String) As String
            If channelID Is Nothing Or ZenvaNex.String.IsNullOrEmpty(channelID) Then
                Return ""
            End If
            Dim sqllist As New ArrayList
            sqllist.Add(New SqlWhereParam("ID", channelID, SqlWhereType.Equal, LogicType.And))
            Return MediaChannels.Provider.MediaChannelsService.ScalarFieldValue(sqllist, "Name", "").ToString
        End Function
#End Region

#Region "按照频道ID获取媒资列表"
        ''' <summary>
        ''' Filter is ChannelID = _ID with no sort text; the DataTable built first is replaced by
        ''' the query result.
        ''' </summary>
        Public Function GetMediaByChannelID(ByVal _ID As String) As DataTable
            Dim _Media As New DataTable()
            _Media = New DataTable()
            Dim sqllist As New ArrayList
            Dim param As New SqlWhereParam("ChannelID", _ID, SqlWhereType.Equal, LogicType.And)
            sqllist.Add(param)
            _Media = Provider.Medias.SelectsInstance(sqllist, "")

            Return _Media
        End Function
#End Region

        ''' <summary>
        ''' Returns at most one row: the channel's record with the highest TotalView.
        ''' </summary>
        Public Function GetMediaTop1ByChannelID(ByVal _ID As String) As DataTable
            Dim _Media As New DataTable()
            _Media = New DataTable()
            Dim sqllist As New ArrayList
            Dim param As New SqlWhereParam("ChannelID", _ID, SqlWhereType.Equal, LogicType.And)
            sqllist.Add(param)
            _Media = Provider.Medias.SelectTop(1, sqllist, "TotalView DESC")
            Return _Media
        End Function
#Region "按照时间段获取媒资列表"
        ''' <summary>
        ''' Both bounds are inclusive; with start 1st 00:00 and end 7th 00:00, a record updated on
        ''' the 7th at 09:00 falls outside.
        ''' </summary>
        Public Function GetMediaByTimeSpan(ByVal _StartDate As DateTime, ByVal _EndDate As DateTime) As DataTable
            Dim _Media As New DataTable()
            _Media = New DataTable()
            Dim sqllist As New ArrayList
            Dim param As New SqlWhereParam("UpdateTime", _StartDate, SqlWhereType.GreaterEqual, LogicType.And)
            sqllist.Add(param)
            param = New SqlWhereParam("UpdateTime", _EndDate, SqlWhereType.LessEqual, LogicType.None)
            sqllist.Add(param)
            _Media = Provider.Medias.SelectsInstance(sqllist, "")

            Return _Media
        End Function
#End Region

#Region "热门视频"
        Public Function GetMediaTop10() As DataTable
            Return GetMediaTop(10)
        End Function
        ''' <summary>
        ''' Sorted by UploadDate, so these are the newest uploads, with no approval filter;
        ''' GetMediaTop10 is this with num = 10.
        ''' </summary>
        Public Function GetMediaTop(ByVal num As Integer) As DataTable
            Return Provider.Medias.SelectTop(num, "UploadDate DESC")
        End Function
        ''' <summary>
        ''' The page count comes from the inherited GetPageCount, given the page size and a
        ''' ChannelID filter; GetPageCountByAlbumID does the same on AlbumID.
        ''' </summary>
        Public Function GetPageCountByChannelID(ByVal id As String, ByVal pageSize As Integer) As Integer
            Dim sqllist As New ArrayList
            sqllist.Add(New SqlWhereParam("ChannelID", id, SqlWhereType.Equal, LogicType.And))
            Return GetPageCount(pageSize, sqllist)
        End Function
        Public Function GetPageCountByAlbumID(ByVal id As String, ByVal pageSize As Integer) As Integer
            Dim sqllist As New ArrayList
            sqllist.Add(New SqlWhereParam("AlbumID", id, SqlWhereType.Equal, LogicType.And))
            Return GetPageCount(pageSize, sqllist)
        End Function
#End Region
#Region "热门媒体"
#Region "热播"
        ''' <summary>
        ''' The six ranking methods share the approved-only filter and differ only in their sort
        ''' column: CommentCount here, then UploadDate, TotalView, Point, WeekView and MonthView;
        ''' count caps the rows.
        ''' </summary>
        Public Function HotMedias(ByVal count As Integer) As DataTable
            Dim sqllist As New ArrayList
            sqllist.Add(New SqlWhereParam("IsApproved", True, SqlWhereType.Equal, LogicType.And))

            Return SelectTop(count, sqllist, "CommentCount DESC")
        End Function
#End Region
#Region "最新"
        ''' <summary>
        ''' Approved records, newest upload first.
        ''' </summary>
        Public Function NewMedias(ByVal count As Integer) As DataTable
            Dim sqllist As New ArrayList
            sqllist.Add(New SqlWhereParam("IsApproved", True, SqlWhereType.Equal, LogicType.And))

            Return SelectTop(count, sqllist, "UploadDate DESC")
        End Function
#End Region
#Region "总榜"
        ''' <summary>
        ''' Approved records by all-time TotalView.
        ''' </summary>
        Public Function TotMedias(ByVal count As Integer) As DataTable
            Dim sqllist As New ArrayList
            sqllist.Add(New SqlWhereParam("IsApproved", True, SqlWhereType.Equal, LogicType.And))

            Return SelectTop(count, sqllist, "TotalView DESC")
        End Function
#End Region
#Region "积分"
        ''' <summary>
        ''' Approved records by the summed Point score, not by average.
        ''' </summary>
        Public Function PointMedias(ByVal count As Integer) As DataTable
            Dim sqllist As New ArrayList
            sqllist.Add(New SqlWhereParam("IsApproved", True, SqlWhereType.Equal, LogicType.And))

            Return SelectTop(count, sqllist, "Point  DESC")
        End Function
#End Region
#Region "周排行"
        ''' <summary>
        ''' WeekView is kept up to date by UpdateMediaCount.
        ''' </summary>
        Public Function WeekMedias(ByVal count As Integer) As DataTable
            Dim sqllist As New ArrayList
            sqllist.Add(New SqlWhereParam("IsApproved", True, SqlWhereType.Equal, LogicType.And))
            Return SelectTop(count, sqllist, "WeekView  DESC")
        End Function
#End Region
#Region "月排行"
        ''' <summary>
        ''' MonthView is kept up to date by UpdateMediaCount.
        ''' </summary>
        Public Function MonthMedias(ByVal count As Integer) As DataTable
            Dim sqllist As New ArrayList
            sqllist.Add(New SqlWhereParam("IsApproved", True, SqlWhereType.Equal, LogicType.And))

            Return SelectTop(count, sqllist, "MonthView  DESC")
        End Function
#End Region


#End Region

#Region "根据名称获取媒体"
        ''' <summary>
        ''' An empty search pages through all records and leaves resultCount at the caller's value.
        ''' Otherwise a record matches if Name or Tag is LIKE the search text; resultCount is
        ''' counted with that same filter, and pageCount is passed on to the paging call.
        ''' </summary>
        Public Function GetSearchMedias(ByVal search As String, Optional ByVal pageindex As Integer = 1, Optional ByVal pageSize As Integer = 10, Optional ByRef pageCount As Integer = 1, Optional ByRef resultCount As Integer = 0) As DataTable
            If search = "" Then
                Return GetPageInstance(pageindex, pageSize, pageCount, "")
            Else

                Dim sqllist As New ArrayList
                sqllist.Add(New SqlWhereParam("Name", search, SqlWhereType.Like, LogicType.And))

                sqllist.Add(New SqlWhereParam("Tag", search, SqlWhereType.Like, LogicType.Or))
                resultCount = GetCount(sqllist)


                Return GetPageInstanceByWhereList(pageindex, pageSize, pageCount, sqllist, "")
            End If

        End Function
#End Region

#Region "根据文件名获取媒体"
        ''' <summary>
        ''' Two steps: look up the ID matching file name, extension, user and server, then load the
        ''' full record. Nothing when no record matches.
        ''' </summary>
        Public Function GetMediaByFileName(ByVal fileName As String, ByVal fileExt As String, ByVal userName As String, ByVal serverID As String) As Media
            Dim ID As String
            Dim sqllist As New ArrayList
            sqllist.Add(New SqlWhereParam("FileName", fileName, SqlWhereType.Equal, LogicType.And))
            ' Three further equality conditions follow the first, so a match needs the same name,
            ' extension, user and server.
            sqllist.Add(New SqlWhereParam("FileExt", fileExt, SqlWhereType.Equal, LogicType.None))
            sqllist.Add(New SqlWhereParam("UserName", userName, SqlWhereType.Equal, LogicType.None))
            sqllist.Add(New SqlWhereParam("ServerID", serverID, SqlWhereType.Equal, LogicType.None))
            ' Only the ID column is read here; the full record is loaded in a second step below.
            ID = ScalarFieldValue(sqllist, "ID", "").ToString
            If ID = "" Then Return Nothing

            Dim mediaInfo As Media = Provider.NewMedia()
            mediaInfo.ID = CInt(ID)
            ' SelectSingleInstance works on the current Data, so the object carrying the ID is
            ' assigned first.
            Data = mediaInfo
            If SelectSingleInstance() Then
                Return DirectCast(Data, Media)
            End If
            Return Nothing
        End Function
#End Region

#Region "批准媒体"
        ''' <summary>
        ''' lock defaults to True; passing False clears IsApproved. A record that does not exist
        ''' gives False with no update, and a non-numeric ID makes CInt throw.
        ''' </summary>
        Public Function ApprovedMedia(ByVal ID As String, Optional ByVal lock As Boolean = True) As Boolean
            Dim mediaInfo As Media = Provider.NewMedia()
            mediaInfo.ID = CInt(ID)
            If sqlOp.SelectSingle(mediaInfo, True) Then
                mediaInfo.IsApproved = lock
                Data = mediaInfo
                Return UpdateInstance(True)
            End If
            Return False
        End Function
#End Region

        ''' <summary>
        ''' Gives False both for a missing record and for one that is not approved.
        ''' </summary>
        Public Function IsApproved(ByVal id As String) As Boolean
            Dim mediaInfo As Media = Provider.NewMedia()
            mediaInfo.ID = CInt(id)
            If sqlOp.SelectSingle(mediaInfo, True) Then
                Return mediaInfo.IsApproved
            End If
            Return False
        End Function

#Region "推荐媒体"
        ''' <summary>
        ''' Sets the UserBest field, not the IsBest column that isbestMedia filters on; same load,
        ''' change and save pattern as ApprovedMedia.
        ''' </summary>
        Public Function IsBest(ByVal id As String, Optional ByVal lock As Boolean = True) As Boolean
            Dim mediaInfo As Media = Provider.NewMedia()
            mediaInfo.ID = CInt(id)
            If sqlOp.SelectSingle(mediaInfo, True) Then
                mediaInfo.UserBest = lock
                Data = mediaInfo
                Return UpdateInstance(True)
            End If
            Return False
        End Function
#End Region

#Region "设置是否置顶"
        ''' <summary>
        ''' Sets UserTop to top (default True) on an existing record and saves; False if the record
        ''' is missing or the save fails.
        ''' </summary>
        Public Function UserTop(ByVal id As String, Optional ByVal top As Boolean = True) As Boolean
            Dim mediaInfo As Media = Provider.NewMedia()
            mediaInfo.ID = CInt(id)
            If sqlOp.SelectSingle(mediaInfo, True) Then
                mediaInfo.UserTop = top
                Data = mediaInfo
                Return UpdateInstance(True)
            End If
            Return False
        End Function
#End Region
#Region "更新媒资的访问量"
        Public Function UpdateMediaCount(ByVal id As Integer) As Boolean
            ' Loads into the backing field itself, so the loaded record stays in Data for the
            ' UpdateInstance call below.
            _media = Provider.NewMedia()
            _media.ID = id
            If Me.SelectSingleInstance() Then
                ' LastView is read before being overwritten, so every rollover test compares the
                ' previous visit with now.
                Dim lastVisit As DateTime = _media.LastView, nowDate As DateTime = Now
                ' On a new day the old TodayView moves to YestodayView and today restarts at 1.
                If lastVisit.Date = nowDate.Date Then
                    _media.TodayView += 1
                Else
                    _media.YestodayView = _media.TodayView
                    _media.TodayView = 1
                End If
                ' ToString("d") on DayOfWeek gives its number, from Sunday = 0 to Saturday = 6. On
                ' a Wednesday dayIndex is 3 and firstDayOfWeek is two days back, on Monday. A
                ' Sunday counts as 7, so its Monday is six days back.
                Dim dayIndex As Integer = CInt(nowDate.DayOfWeek.ToString("d"))
                If dayIndex = 0 Then dayIndex = 7
                '这星期的第一天
                Dim firstDayOfWeek As DateTime = nowDate.Date.AddDays(1 - dayIndex)
                '上次访问的时间距离这星期的第一天的时间间隔
                Dim spanValue As TimeSpan = lastVisit.Date.Subtract(firstDayOfWeek)
                ' WeekView grows while the last view lies 0 to 6 whole days after firstDayOfWeek,
                ' midnight of Monday; otherwise it restarts at 1. Example: now is Wednesday 15:00,
                ' so firstDayOfWeek is Monday 0:00. A last view on Tuesday 10:00 gives Days 1, so
                ' WeekView + 1; one on the Sunday before gives Days -1, so WeekView is 1.
                _media.WeekView = CInt(IIf(spanValue.Days < 7 And spanValue.Days > -1, _media.WeekView + 1, 1))

                ' A different month (or year) restarts MonthView at 1.
                _media.MonthView = CInt(IIf(lastVisit.Year = nowDate.Year And lastVisit.Month = nowDate.Month, _media.MonthView + 1, 1))
                ' TotalView always grows by one, with no rollover.
                _media.TotalView += 1
                _media.LastView = nowDate
                ' The album total and the daily player count are updated only after this save
                ' succeeds; their results are ignored.
                If UpdateInstance(True) Then
                    MediaAlbums.Provider.MediaAlbumsService.UpdateTotalViewByID(_media.AlbumID.ToString())
                    DTCount.Provider.CountService.UpdatePlayerCount(DateTime.Now)
                    Return True
                End If
            End If

            ' False when the ID does not exist or the save fails.
            Return False
        End Function
#End Region
#Region "精品推荐"
        ''' <summary>
        ''' Records flagged IsBest, most viewed first, capped at top.
        ''' </summary>
        Public Function isbestMedia(ByVal top As Integer) As DataTable

            Dim sqllist As New ArrayList
            sqllist.Add(New SqlWhereParam("IsBest", True, SqlWhereType.Equal, LogicType.And))

            Return SelectTop(top, sqllist, "TotalView DESC")
        End Function

#End Region
#Region "显示个人媒资列表"
        Public Function GetMediaByUserName(ByVal userName As String) As DataTable
            Dim sqllist As New ArrayList
            sqllist.Add(New SqlWhereParam("UserName", userName, SqlWhereType.Equal, LogicType.And))
            ' The row limit of 5 is fixed; userName is not checked for empty.
            Return SelectTop(5, sqllist, "TotalView DESC")
        End Function
#End Region

#Region "按照媒体ID的标签获取媒体列表"
        Public Function GetMediaByTag(ByVal tag As String) As DataTable
            ' Splits on the ASCII comma only; "a" gives one element, "a,b" gives two.
            Dim tags() As String = tag.Split(",")

            Dim sqllist As New ArrayList
            ' Each tag adds a group of three conditions: Tag LIKE, IsConverted and IsApproved. The
            ' first group opens with And and each later one with Or, so "a,b" adds six parameters.
            If tags.Length > 1 Then
                sqllist.Add(New SqlWhereParam("Tag", tags(0), SqlWhereType.Like, LogicType.And))
                sqllist.Add(New SqlWhereParam("IsConverted", True, SqlWhereType.Equal, LogicType.None))
                sqllist.Add(New SqlWhereParam("IsApproved", True, SqlWhereType.Equal, LogicType.None))
                For i As Integer = 1 To tags.Length - 1
                    sqllist.Add(New SqlWhereParam("Tag", tags(i), SqlWhereType.Like, LogicType.Or))
                    sqllist.Add(New SqlWhereParam("IsConverted", True, SqlWhereType.Equal, LogicType.None))
                    sqllist.Add(New SqlWhereParam("IsApproved", True, SqlWhereType.Equal, LogicType.None))
                Next
            ElseIf tags.Length = 1 Then
                sqllist.Add(New SqlWhereParam("Tag", tags(0), SqlWhereType.Like, LogicType.And))
                sqllist.Add(New SqlWhereParam("IsConverted", True, SqlWhereType.Equal, LogicType.None))
                sqllist.Add(New SqlWhereParam("IsApproved", True, SqlWhereType.Equal, LogicType.None))
            Else
                Return Nothing
            End If

            ' At most nine rows, with the most DigCount first.
            Return SelectTop(9, sqllist, "DigCount DESC")
        End Function
#End Region

#Region "查看相关视频"
        Public Function aboatMedia(ByVal tag As String) As DataTable
            ' The full-width comma is turned into an ASCII one, so both separators are handled
            ' alike.
            tag = tag.Replace("，", ",")
            Dim tags() As String
            Dim i As Integer = tag.IndexOf(",")
            ' A comma after the first character picks comma splitting, otherwise spaces:
            ' "news,sport" and "news sport" both give "news", while ",x" (comma at index 0) is
            ' split on spaces and stays ",x".
            If i > 0 Then
                tags = tag.Split(",")
            Else
                tags = tag.Split(" ")
            End If

            Dim sqllist As New ArrayList
            ' Only the first piece is used, together with the converted and approved conditions;
            ' the result is the nine newest uploads.
            sqllist.Add(New SqlWhereParam("Tag", tags(0), SqlWhereType.Like, LogicType.And))
            sqllist.Add(New SqlWhereParam("IsConverted", True, SqlWhereType.Equal, LogicType.None))
            sqllist.Add(New SqlWhereParam("IsApproved", True, SqlWhereType.Equal, LogicType.None))
            Return SelectTop(9, sqllist, "UploadDate DESC")
        End Function
#End Region

#Region "获取ID2"
        Public Function GetID2ByID(ByVal id As Integer) As String
            Dim sqllist As New ArrayList
            sqllist.Add(New SqlWhereParam("ID", id, SqlWhereType.Equal, LogicType.And))
            ' Returns the ID2 column of the record with this ID, as text.
            Return ScalarFieldValue(sqllist, "ID2", "").ToString
        End Function
#End Region

#Region "获取上传时间"
        Public Function GetUploadDateByID(ByVal id As String, Optional ByVal format As String = "yyyy-MM-dd hh:mm:ss") As String
            Dim sqllist As New ArrayList
            sqllist.Add(New SqlWhereParam("ID", id, SqlWhereType.Equal, LogicType.And))
            ' UploadDate is read as text; anything IsDate rejects, such as an empty result,
            ' returns "".
            Dim times As String = CStr(MyBase.ScalarFieldValue(sqllist, "UploadDate", ""))

            If Not IsDate(times) Then Return ""
            ' The text is converted to a Date implicitly, using the current culture, then
            ' formatted with format.
            Dim time As Date = times
            Return time.ToString(format)
        End Function
#End Region

#Region "获取图片"
        ''' <summary>
        ''' If the load fails, mediaInfo remains the ID-only object rather than Nothing, so the
        ''' placeholder and URL rules below still run on it.
        ''' </summary>
        Public Function GetImgUrl(ByVal id As String) As String
            Dim mediaInfo As Media = Provider.NewMedia()
            mediaInfo.ID = CInt(id)
            Provider.Medias.Data = mediaInfo
            Dim fileServer As Server.Server
            Dim imgurl As String
            If Provider.Medias.SelectSingleInstance Then
                mediaInfo = Provider.Medias.Data
            End If
            If mediaInfo Is Nothing Then Return ""
            ' Type 2 is exempt from the conversion check; any other unconverted record gets the
            ' fixed placeholder image.
            If Not mediaInfo.IsConverted And Not mediaInfo.MediaType = 2 Then
                Return "/html/Skins/default/images/notConvert.jpg"
            End If
            If mediaInfo.MediaType = 2 Then
                '为专辑时返回专辑图片
                If mediaInfo.ImageUrl = "" Then
                    Return "/html/Skins/default/images/Album_pic.jpg"
                Else
                    Return mediaInfo.ImageUrl
                End If

            Else
                ' The keyframe URL is built on the domain of the record's file server.
                fileServer = Server.Provider.Servers.GetFileServer(mediaInfo.ServerID.ToString())
                imgurl = fileServer.Domain
                Return GetImgUrl(imgurl, mediaInfo.FileName, mediaInfo.ImageUrl, ".jpg")
            End If
        End Function
#End Region
#Region "获取关键帧图片"
        Public Function GetImgUrl(ByVal serverDomain As String, ByVal fileName As String, ByVal imageUrl As String, Optional ByVal ext As String = ".jpg") As String
            ' Adds the missing slash, so "srv" and "srv/" both give "srv/Images/abc_1.jpg" for
            ' file name "abc", image URL "_1" and ext ".jpg".
            If Not serverDomain.EndsWith("/") Then serverDomain &= "/"
            Return serverDomain & "Images/" & fileName & imageUrl & ext
        End Function
#End Region
#Region "根据mediaID取媒体的MediaType"
        Public Function GetMediaTypeByID(ByVal id As String) As String
            ' The ID must exist: GetMediaById returns Nothing otherwise, and reading MediaType on
            ' Nothing throws NullReferenceException.
            Return GetMediaById(id).MediaType.ToString()
        End Function

#End Region


#Region "顶"
        ''' <summary>
        ''' Adds one to DigCount and returns the new value, so a record at 4 returns 5; -1 when the
        ''' save fails. A failed load still counts, starting from the blank object's value.
        ''' </summary>
        Public Function Sustain(ByVal id As String) As Integer
            Dim mediaInfo As Media = Provider.NewMedia()
            mediaInfo.ID = CInt(id)
            Provider.Medias.Data = mediaInfo
            If Provider.Medias.SelectSingleInstance() Then
                mediaInfo = DirectCast(Provider.Medias.Data, Media)
            End If
            mediaInfo.DigCount += 1
            Provider.Medias.Data = mediaInfo
            If UpdateInstance(True) Then
                Return mediaInfo.DigCount
            End If
            Return -1
        End Function
#End Region
#Region "踩"
        ''' <summary>
        ''' Same as Sustain, but on PaiCount.
        ''' </summary>
        Public Function Tread(ByVal id As String) As Integer
            Dim mediaInfo As Media = Provider.NewMedia()
            mediaInfo.ID = CInt(id)
            Provider.Medias.Data = mediaInfo
            If Provider.Medias.SelectSingleInstance() Then
                mediaInfo = DirectCast(Provider.Medias.Data, Media)
            End If
            mediaInfo.PaiCount += 1
            Provider.Medias.Data = mediaInfo
            If UpdateInstance(True) Then
                Return mediaInfo.PaiCount
            End If
            Return -1
        End Function
#End Region

#Region "打分"
        ''' <summary>
        ''' Adds the score to Point and one to PointCount, so the average score is Point /
        ''' PointCount: 40 over 10 votes plus a 5 gives 45 over 11. False if the record is missing
        ''' or the save fails.
        ''' </summary>
        Public Function Point(ByVal id As String, ByVal _point As Integer) As Boolean
            Dim mediaInfo As Media = GetMediaById(id)
            If mediaInfo Is Nothing Then
                Return False
            End If
            mediaInfo.Point += _point
            mediaInfo.PointCount += 1
            Provider.Medias.Data = mediaInfo
            If UpdateInstance(True) Then
                Return True
            End If
            Return False
        End Function
#End Region

#Region "根据mediaid获取媒体"
        ''' <summary>
        ''' Returns the same object that was assigned to Data, and only when SelectSingleInstance
        ''' reports success; Nothing otherwise.
        ''' </summary>
        Public Function GetMediaById(ByVal id As String) As Zenvanex.BLL.Media.IMedia
            Dim mediaInfo As Media = Provider.NewMedia()
            mediaInfo.ID = CInt(id)
            Provider.Medias.Data = mediaInfo

            If Provider.Medias.SelectSingleInstance() Then
                Return mediaInfo
            End If
            Return Nothing
        End Function
#End Region

#Region "根据mediaid2获取媒体"
        ''' <summary>
        ''' Two steps: map ID2 to the numeric ID, then load the full record; an unknown ID2 returns
        ''' Nothing before any load.
        ''' </summary>
        Public Function GetMediaById2(ByVal id2 As String) As Zenvanex.BLL.Media.IMedia
            Dim sqllist As New ArrayList
            sqllist.Add(New SqlWhereParam("ID2", id2, SqlWhereType.Equal, LogicType.And))
            Dim ID As String = ScalarFieldValue(sqllist, "ID", "").ToString
            If ID = "" Then Return Nothing

            Dim mediaInfo As Media = Provider.NewMedia()
            mediaInfo.ID = CInt(ID)
            Data = mediaInfo

            If SelectSingleInstance() Then
                Return mediaInfo
            End If
            Return Nothing
        End Function
#End Region

#Region "根据media id2更新视频下载次数"
        ''' <summary>
        ''' Adds one to PackCount on the record found by ID2 and saves through Provider.Medias;
        ''' False when ID2 is unknown or the save fails.
        ''' </summary>
        Public Function UpdatePackCountByID2(ByVal id2 As String) As Boolean
            Dim media1 As IMedia = GetMediaById2(id2)
            If media1 Is Nothing Then
                Return False
            End If
            media1.PackCount += 1
            Provider.Medias.Data = media1
            If Provider.Medias.UpdateInstance(True) Then
                Return True
            End If
            Return False
        End Function
#End Region

#Region "根据media id2更新视频下评论数"
        Public Function UpdateCommentCountByID2(ByVal ids As String) As Boolean
            ' The result replaces the backing field of Data; when it is Nothing, the next read of
            ' Data creates an empty Media.
            _media = GetMediaById2(ids)
            If _media Is Nothing Then Return False
            _media.CommentCount += 1

            Provider.Medias.Data = _media
            If Provider.Medias.UpdateInstance(True) Then

                Return True
            End If
            Return False
        End Function
#End Region
#Region "新增媒体"
        ''' <summary>
        ''' An insert counts as a success when it affects at least one row. Only then are the album,
        ''' channel, user and daily upload counts raised and a Create log written. The Boolean
        ''' result is returned as Object.
        ''' </summary>
        Public Function CreateInstance(ByVal idate As Zenvanex.DAL.IData) As Object
            Dim mediaInfo As Media = DirectCast(idate, Media)
            Dim sqlResult As Boolean = ((sqlOp.Insert(idate)) > 0)
            If sqlResult Then
                MediaAlbums.Provider.MediaAlbumsService.UpdateFileCountByID(mediaInfo.AlbumID.ToString)
                MediaChannels.Provider.MediaChannelsService.UpdateFileCountByID(mediaInfo.ChannelID.ToString)
                UserData.Provider.UserDatas.UpdateMedaiCountByUser(mediaInfo.UserName)
                DTCount.Provider.CountService.UpdateUploadCount(DateTime.Now)
                WriteLog(idate, Zenvanex.DAL.LogType.Create, "")
            End If
            Return sqlResult
        End Function
#End Region

#Region "取图片集"
        Public Function GetImagesByMedia(ByVal media As IMedia) As String()
            Dim sUrl As String = ""
            ' A media whose server cannot be found returns Nothing with no request.
            Dim fileServer As Server.Server = Server.Provider.Servers.GetFileServer(media.ServerID.ToString())
            If fileServer Is Nothing Then
                Return Nothing
            End If
            sUrl = fileServer.Domain

            ' No separator is added between the domain and "Image.axd", unlike GetImgUrl, so the
            ' domain must already end with "/".
            Dim request As System.Net.WebRequest = System.Net.WebRequest.Create(sUrl & "Image.axd?file=" & media.FileName)

            ' Using disposes the response and the reader; a failed request throws from GetResponse
            ' before anything is read.
            Using response As System.Net.HttpWebResponse = DirectCast(request.GetResponse(), System.Net.HttpWebResponse), reader As New System.IO.StreamReader(response.GetResponseStream())
                Dim imagesString As String = reader.ReadToEnd()
                ' The whole response body is a comma-separated list of image names, returned as an
                ' array.
                Return imagesString.Split(","c)
            End Using

        End Function
#End Region
    End Class

    ''' <summary>
    ''' The private constructor and the shared _Instance give one Provider, set up with "BLL" and
    ''' "Media". NewMedia and Medias ask the base class for objects by the names "Media" and
    ''' "Medias".
    ''' </summary>
    Public Class Provider
        Inherits ZenvaNex.Activator.ProviderBase
        Private Sub New()
            MyBase.New("BLL", "Media")
        End Sub

        Private Shared _Instance As New Provider
        Public Shared Function NewMedia() As IMedia
            Return _Instance.NewInstance(Of Media)("Media")
        End Function
        Public Shared ReadOnly Property Medias() As Medias
            Get
                Return _Instance.GetInstance(Of Zenvanex.BLL.Media.Medias)("Medias")
            End Get
        End Property
    End Class

End Namespace
#End Region
