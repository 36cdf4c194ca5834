' Business service for media records. It builds where-lists of DAL.SqlWhereParam in an ArrayList
' and hands them to the InstancesBase helpers (SelectTop, SelectsInstance, paging,
' ScalarFieldValue) to list, search and page media. The private media field backs the Data
' property. Most update methods load a record, change counters or flags, make it the current Data
' and then call UpdateInstance, so Data must point at the changed record before saving. Successful
' view, insert and count changes also push totals into the album, channel, user and daily count
' services.
Imports Zenvanex.DAL.ComponentModel
Imports ZenvaNex.ComponentModel

Namespace HDMedia
    Public Class HDMedias
        Inherits DAL.InstancesBase

        ''' <summary>
        ''' Current record behind Data. UpdateMediaCount and UpdateCommentCountByID2 assign it
        ''' directly; other methods set it through the Data setter.
        ''' </summary>
        Private media As HDMedia

        Public Overrides Property Data() As DAL.IData
            Set(ByVal value As DAL.IData)
                ' A value that is not an HDMedia makes CType throw InvalidCastException; Nothing
                ' is accepted and is replaced later by the getter.
                media = CType(value, HDMedia)
            End Set
            Get
                ' Lazily creates an empty HDMedia, so the getter never returns Nothing, even when
                ' nothing was assigned or Nothing was set.
                If media Is Nothing Then
                    media = New HDMedia
                End If
                Return media
            End Get

        End Property

        Public Overrides Sub WriteLog(ByVal idate As DAL.IData, ByVal type As DAL.LogType, Optional ByVal where As String = "")
            ' Logging is delegated to the Log provider, passing the record, the operation kind and
            ' the optional location string.
            Log.Provider.Logs.Write(idate, type, where)
        End Sub

        ''' <summary>
        ''' 获取频道名称
        ''' </summary>
        Public Function GetChannelName(ByVal channelID As String) As String
            ' A null or empty ID returns "" without a query. Otherwise the Name of the channel row
            ' with this ID is read, with "" passed as ScalarFieldValue's default.
            If channelID Is Nothing Or ZenvaNex.String.IsNullOrEmpty(channelID) Then
                Return ""
            End If
            Dim alist As New ArrayList
            alist.Add(New DAL.SqlWhereParam("ID", channelID))
            Return HDMediaChannels.Provider.HDMediaChannelsService.ScalarFieldValue(alist, "Name", "").ToString
        End Function

        ''' <summary>
        ''' 通过ChannelID获取图片列表
        ''' </summary>
        Public Function GetMediaByChannelID(ByVal _ID As String) As DataTable
            Dim data As New DataTable
            data = New DataTable
            Dim warr As New ArrayList
            ' Returns every row whose ChannelID equals _ID, as produced by SelectsInstance.
            warr.Add(New DAL.SqlWhereParam("ChannelID", _ID))
            data = SelectsInstance(warr)
            Return data
        End Function

        ''' <summary>
        ''' 获取频道TOP4
        ''' </summary>
        Public Function GetMediaTop4ByChannelID(ByVal _ID As String) As DataTable
            Dim data As New DataTable
            data = New DataTable
            Dim warr As New ArrayList
            warr.Add(New DAL.SqlWhereParam("ChannelID", _ID))
            ' At most four rows of the channel, with the highest TotalView first.
            data = SelectTop(4, warr, "TotalView DESC")
            Return data
        End Function

        ''' <summary>
        ''' 通过时段获取列表
        ''' </summary>
        Public Function GetMediaByTimeSpan(ByVal _StartDate As DateTime, ByVal _EndDate As DateTime) As DataTable
            Dim data As New DataTable
            data = New DataTable
            Dim warr As New ArrayList
            ' Both bounds are inclusive (GE and LE) and are joined with And, so records updated
            ' exactly at _StartDate or _EndDate are included.
            warr.Add(New DAL.SqlWhereParam("UpdateTime", _StartDate, DAL.SqlWhereType.GE))
            warr.Add(New DAL.SqlWhereParam("UpdateTime", _EndDate, DAL.SqlWhereType.LE, DAL.LogicType.And))
            data = SelectsInstance(warr)
            Return data
        End Function

        ''' <summary>
        ''' 获取最新上传影像
        ''' </summary>
        Public Function GetMediaTop(ByVal num As Integer) As DataTable
            ' Newest uploads come first. There is no IsApproved filter, unlike NewHDMedias.
            Return SelectTop(num, "UploadDate DESC")
        End Function

        ''' <summary>
        ''' 获取推荐影像和TopPoint
        ''' </summary>
        Public Function GetMediaTopPoint(ByVal num As Integer) As DataTable
            ' Highest Point comes first, again without the IsApproved filter that PointHDMdias
            ' applies.
            Return SelectTop(num, "Point DESC")
        End Function

        ''' <summary>
        ''' 从第几个获取多少个
        ''' </summary>
        Public Function GetMediaTopPoint(ByVal min As Integer, ByVal max As Integer) As DataTable
            ' Fetches the top max rows and drops the first min of them, leaving ranks min+1 to
            ' max. For min=2 and max=5, the rows ranked 3, 4 and 5 remain. min must not exceed the
            ' number of rows returned, or RemoveAt(0) throws ArgumentOutOfRangeException.
            Dim dt As DataTable = GetMediaTopPoint(max)
            Dim index As Integer
            For index = 0 To min - 1
                dt.Rows.RemoveAt(0)
            Next
            Return dt
        End Function

        Public Function GetSearchMedias(ByVal search As String, Optional ByVal pageindex As Integer = 1, Optional ByVal pageSize As Integer = 10, Optional ByRef pageCount As Integer = 1, Optional ByRef resultCount As Integer = 0) As DataTable
            ' An empty search returns an unfiltered page and leaves resultCount as the caller
            ' passed it. Otherwise Name or Tag must contain the text (LIKEALL, joined by Or),
            ' resultCount is counted over the same conditions, and pageCount goes ByRef into the
            ' paging call.
            If search = "" Then
                Return GetPageInstance(pageindex, pageSize, pageCount)
            Else
                Dim arr As New ArrayList
                arr.Add(New DAL.SqlWhereParam("Name", search, DAL.SqlWhereType.LIKEALL))
                arr.Add(New DAL.SqlWhereParam("Tag", search, DAL.SqlWhereType.LIKEALL, DAL.LogicType.Or))
                resultCount = GetCount(arr)
                Return GetPageInstanceByWhereList(pageindex, pageSize, pageCount, arr)
            End If
        End Function

        Public Function UpdateMediaCount(ByVal id As Integer) As Boolean
            ' Assigning the field directly makes this new record, which holds only the ID, the one
            ' that Data returns, so SelectSingleInstance and UpdateInstance work on it.
            media = Provider.NewHDMedia
            media.ID = id
            ' Nothing is counted when the record cannot be loaded.
            If SelectSingleInstance() Then
                Dim ldate As DateTime
                Dim ndate As DateTime
                ldate = media.LastView
                ndate = Now
                ' On a new day, yesterday's count takes today's value and today restarts at 1.
                If ldate.Date = ndate.Date Then
                    media.TodayView += 1
                Else
                    media.YestodayView = media.TodayView
                    media.TodayView = 1
                End If
                ' The numeric DayOfWeek string is converted to an Integer, and AddDays(1 - wd)
                ' moves to midnight of Monday. For example, Wednesday is wd=3, so AddDays(-2);
                ' Sunday (0) counts as 7, so its Monday is six days back.
                Dim wd As Integer = ndate.DayOfWeek.ToString("d")
                If wd = 0 Then wd = 7
                Dim newWeek As DateTime
                newWeek = ndate.Date.AddDays(1 - wd)
                ' span is the number of days from this week's Monday to the day of the last view.
                ' A value from 0 to 6 means the last view fell in the current week, so WeekView
                ' grows. A last view on the previous Sunday gives -1 and resets WeekView to 1.
                Dim span As TimeSpan = ldate.Date.Subtract(newWeek)
                media.WeekView = IIf(span.Days < 7 And span.Days > -1, media.WeekView + 1, 1)
                ' A different month (or year) restarts the month count.
                media.MonthView = IIf(ldate.Year = ndate.Year And ldate.Month = ndate.Month, media.MonthView + 1, 1)
                media.TotalView += 1
                media.LastView = ndate
                ' Album total views and the daily player count are bumped only after the media row
                ' is saved; the results of those calls are ignored.
                If UpdateInstance() Then
                    HDMediaAlbums.Provider.HDMediaAlbumsService.UpdateTotalViewByID(media.AlbumID.ToString)
                    DTCount.Provider.CountService.UpdatePlayerCount(DateTime.Now)
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Function

        '根据ID获取ID2
        Function GetID2ByID(ByVal id As Integer) As String
            ' Returns the ID2 of the row with this ID as a string, with "" passed as
            ' ScalarFieldValue's default.
            Dim alist As New ArrayList
            alist.Add(New DAL.SqlWhereParam("ID", id))
            Return ScalarFieldValue(alist, "ID2", "").ToString
        End Function

        Function GetMediaByTag(ByVal tag As String) As DataTable
            ' Comma-separated tags become Or-joined contains conditions. For "a,b" the filter is
            ' Tag LIKEALL a Or Tag LIKEALL b, and the twelve matches with the highest DigCount are
            ' returned. The first condition carries no logic type because nothing precedes it.
            Dim tagss() As String = tag.Split(","c)
            Dim warr As New ArrayList
            Dim ex As DAL.SqlWhereParam
            If tagss.Length > 1 Then
                ex = New DAL.SqlWhereParam("Tag", tagss(0), DAL.SqlWhereType.LIKEALL)
                warr.Add(ex)
                For i As Integer = 1 To tagss.Length - 1
                    ex = New DAL.SqlWhereParam("Tag", tagss(i), DAL.SqlWhereType.LIKEALL, DAL.LogicType.Or)
                    warr.Add(ex)
                Next
            ElseIf tagss.Length = 1 Then
                ex = New DAL.SqlWhereParam("Tag", tagss(0), DAL.SqlWhereType.LIKEALL)
                warr.Add(ex)
            Else
                Return Nothing
            End If
            Return SelectTop(12, warr, "DigCount DESC")

        End Function

        ''' <summary>
        ''' 获取文件上传时间
        ''' </summary>
        Public Function GetUploadDateByID(ByVal id As String, Optional ByVal format As String = "yyyy-MM-dd hh:mm:ss") As String
            ' Returns "" when the upload date is missing or does not parse as a date. Otherwise
            ' the date is reformatted with format, whose default uses the 12-hour hh field.
            Dim alist As New ArrayList
            alist.Add(New DAL.SqlWhereParam("ID", id))
            Dim ndate As String = CStr(ScalarFieldValue(alist, "UploadDate", ""))
            If Not IsDate(ndate) Then
                Return ""
            End If
            Dim dt As DateTime = CDate(ndate)
            Return dt.ToString(format)
        End Function

        Public Function IsBest(ByVal id As String, Optional ByVal lock As Boolean = True) As Boolean
            ' Loads the record by ID via sqlOp.SelectSingle, sets UserBest to lock (False clears
            ' it), makes the record Data and saves it. Returns False when the record is missing,
            ' otherwise returns UpdateInstance's result. id must be numeric, because CInt throws
            ' on other text.
            Dim media As HDMedia = Provider.NewHDMedia
            media.ID = CInt(id)
            If sqlOp.SelectSingle(media, True) Then
                media.UserBest = lock
                Data = media
                Return UpdateInstance
            Else
                Return False
            End If
        End Function

        Function UserTop(ByVal id As String, Optional ByVal top As Boolean = True) As Boolean
            ' Uses the same load, flag, assign-Data and save sequence as IsBest, for the UserTop
            ' flag.
            Dim media As HDMedia = Provider.NewHDMedia
            media.ID = CInt(id)
            If sqlOp.SelectSingle(media, True) Then
                media.UserTop = top
                Data = media
                Return UpdateInstance
            Else
                Return False
            End If
        End Function

        Function GetImgUrl(ByVal id As String) As String
            ' When the load fails, media stays the new record that holds only the ID, so the
            ' checks below run on its default field values.
            Dim media As HDMedia = Provider.NewHDMedia
            media.ID = CInt(id)
            Provider.HDMedias.Data = media
            If Provider.HDMedias.SelectSingleInstance() Then
                media = Provider.HDMedias.Data()
            End If
            If (media Is Nothing) Then
                Return ""
            End If

            ' MediaType 2 is excluded here, so audio always falls through to the audio
            ' placeholder, even when it is not converted.
            If Not media.IsConverted And Not media.MediaType = 2 Then
                Return "/html/Skins/default/images/notConvert.jpg"
            End If
            If media.MediaType = 2 Then
                Return "/html/Skins/default/images/Audio.jpg"
            End If
            ' The record's ServerID selects the file server whose Domain prefixes the image path.
            Dim sv As Server.Server = Server.Provider.Servers.GetFileServer(media.ServerID.ToString)
            Dim serverDomain As String = sv.Domain
            Return GetImgUrl(serverDomain, media.FileName, media.ImageUrl)

        End Function

        Public Function ApprovedMedia(ByVal ID As String, Optional ByVal lock As Boolean = True) As Boolean
            ' Sets or clears IsApproved with the same load, assign-Data and save sequence as
            ' IsBest. Only approved rows appear in HotHDMedias, NewHDMedias, TotHDMdias and
            ' PointHDMdias.
            Dim media As HDMedia = Provider.NewHDMedia
            media.ID = CInt(ID)
            If sqlOp.SelectSingle(media, True) Then
                media.IsApproved = lock
                Data = media
                Return UpdateInstance
            Else
                Return False
            End If

        End Function

        Function IsApproved(ByVal id As String) As Boolean
            Dim media As HDMedia = Provider.NewHDMedia
            media.ID = CInt(id)
            ' A record that cannot be loaded reads as not approved.
            If sqlOp.SelectSingle(media, True) Then
                Return media.IsApproved
            Else
                Return False
            End If
        End Function

        Function GetImgUrl(ByVal serverDomain As String, ByVal fileName As String, ByVal imageUrl As String) As String
            ' Adds a trailing slash when missing, then appends Images/, the file name, imageUrl
            ' and .jpg. For example, "srv", "abc" and "_1" give "srv/Images/abc_1.jpg".
            If Not serverDomain.EndsWith("/") Then
                serverDomain &= "/"
            End If
            Return serverDomain & "Images/" & fileName & imageUrl & ".jpg"
        End Function

        ''' <summary>
        ''' 获取热播影像
        ''' </summary>
        Public Function HotHDMedias(ByVal count As Integer) As DataTable
            ' Approved media only, most commented first. NewHDMedias, TotHDMdias and PointHDMdias
            ' differ from this only in the sort column.
            Dim cpt As String = "CommentCount"
            Dim alist As New ArrayList
            alist.Add(New DAL.SqlWhereParam("IsApproved", True))
            Return SelectTop(count, alist, cpt + " DESC")

        End Function

        ''' <summary>
        ''' 获取最新上传的影像
        ''' </summary>
        Public Function NewHDMedias(ByVal count As Integer) As DataTable
            Dim cpt As String = "UploadDate"
            Dim alist As New ArrayList
            alist.Add(New DAL.SqlWhereParam("IsApproved", True))
            Return SelectTop(count, alist, cpt + " DESC")
        End Function

        ''' <summary>
        ''' 获取点击率最高的多媒体
        ''' </summary>
        Public Function TotHDMdias(ByVal count As Integer) As DataTable
            Dim cpt As String = "TotalView"
            Dim alist As New ArrayList
            alist.Add(New DAL.SqlWhereParam("IsApproved", True))
            Return SelectTop(count, alist, cpt + " DESC")
        End Function

        ''' <summary>
        ''' 获取推荐最高的多媒体
        ''' </summary>
        Public Function PointHDMdias(ByVal count As Integer) As DataTable
            Dim cpt As String = "Point"
            Dim alist As New ArrayList
            alist.Add(New DAL.SqlWhereParam("IsApproved", True))
            Return SelectTop(count, alist, cpt + " DESC")
        End Function

        ''' <summary>
        ''' 通过Channel获取分页数
        ''' </summary>
        Public Function GetPageCountByChannelID(ByVal id As String, ByVal pageSize As Integer) As Integer
            Dim pc As Integer
            Dim warr As New ArrayList
            warr.Add(New DAL.SqlWhereParam("ChannelID", id))
            ' Page 1 is fetched and discarded; the call is made for the page count it writes into
            ' pc through ByRef, which depends on how many rows match the channel.
            GetPageInstanceByWhereList(1, pageSize, pc, warr, "")
            Return pc
        End Function

        Public Function GetPageCountByAlbumID(ByVal id As String, ByVal pageSize As Integer) As Integer
            Dim pc As Integer
            Dim warr As New ArrayList
            warr.Add(New DAL.SqlWhereParam("AlbumID", id))
            ' Uses the same page-count technique as GetPageCountByChannelID, filtered by AlbumID.
            GetPageInstanceByWhereList(1, pageSize, pc, warr, "")
            Return pc
        End Function


        ''' <summary>
        ''' 顶
        ''' </summary>
        Public Function Sustain(ByVal id As String) As Integer
            ' Increments DigCount and returns the new value, or -1 when the update fails. The
            ' loaded record is taken from Provider.HDMedias.Data, not from this instance's Data.
            ' Tread does the same for PaiCount.
            Dim media As HDMedia = Provider.NewHDMedia
            media.ID = CInt(id)
            Provider.HDMedias.Data = media
            If Provider.HDMedias.SelectSingleInstance() Then
                media = Provider.HDMedias.Data
            End If
            media.DigCount += 1
            Provider.HDMedias.Data = media
            If UpdateInstance(True) Then
                Return media.DigCount

            Else
                Return -1
            End If
        End Function

        Public Function Tread(ByVal id As String) As Integer
            Dim media As HDMedia = Provider.NewHDMedia
            media.ID = CInt(id)
            Provider.HDMedias.Data = media
            If Provider.HDMedias.SelectSingleInstance() Then
                media = Provider.HDMedias.Data
            End If
            ' PaiCount is raised by one and returned, so a record at 7 returns 8 when the save
            ' succeeds.
            media.PaiCount += 1
            Provider.HDMedias.Data = media
            If UpdateInstance(True) Then
                Return media.PaiCount

            Else
                Return -1
            End If
        End Function

        Public Function Point(ByVal id As String, ByVal _point As Integer) As Boolean
            ' Adds _point to the running total and one to PointCount. For example, ratings of 4
            ' and then 5 leave Point at 9 and PointCount at 2.
            Dim media As HDMedia = GetMediaById(id)
            If media Is Nothing Then
                Return False
            Else
                media.Point += _point
                media.PointCount += 1
                Provider.HDMedias.Data = media
                If UpdateInstance(True) Then
                    Return True
                Else
                    Return False
                End If
            End If
        End Function

        Public Function GetMediaById(ByVal id As String) As Media.IMedia
            ' Loads by numeric ID through the provider's HDMedias. When the load fails, the
            ' returned object is the new record that holds only the ID, not Nothing.
            Dim media As HDMedia = Provider.NewHDMedia
            media.ID = CInt(id)
            Provider.HDMedias.Data = media
            If Provider.HDMedias.SelectSingleInstance() Then
                media = Provider.HDMedias.Data
            End If
            Return media
        End Function

        Public Function GetMediaById2(ByVal id2 As String) As Media.IMedia
            Dim alist As New ArrayList
            alist.Add(New DAL.SqlWhereParam("ID2", id2))
            ' Two steps: looks up the numeric ID for this ID2, then loads the full record by that
            ' ID. No match for ID2, or a failed load, returns Nothing.
            Dim id As String = ScalarFieldValue(alist, "ID", "").ToString
            If id = "" Then Return Nothing
            Dim media As HDMedia = Provider.NewHDMedia
            media.ID = CInt(id)
            Me.Data = media
            If SelectSingleInstance() Then
                Return media
            Else
                Return Nothing
            End If
        End Function

        Function CreateInstance(ByVal idate As DAL.IData) As Object
            ' idate must be an HDMedia for this implicit conversion. The Boolean result is
            ' returned boxed as Object.
            Dim media As HDMedia = idate
            Dim flags As Boolean = sqlOp.Insert(idate) > 0
            ' Only when sqlOp.Insert reports at least one row does the code update the album and
            ' channel file counts, the uploader's media count and the daily upload count, and
            ' write an Insert log.
            If flags Then
                HDMediaAlbums.Provider.HDMediaAlbumsService.UpdateFileCountByID(media.AlbumID.ToString)
                HDMediaChannels.Provider.HDMediaChannelsService.UpdateFileCountByID(media.ChannelID.ToString)
                UserData.Provider.UserDatas.UpdateMedaiCountByUser(media.UserName)
                DTCount.Provider.CountService.UpdateUploadCount(DateTime.Now)
                WriteLog(idate, DAL.LogType.Insert)
            End If
            Return flags
        End Function

        Public Function GetMediaByFileName(ByVal fileName As String, ByVal fileExt As String, ByVal userName As String, ByVal serverID As String) As HDMedia
            ' Finds a record by file name, extension, uploader and server, then loads it by ID as
            ' GetMediaById2 does, returning the loaded Data.
            Dim alist As New ArrayList
            alist.Add(New DAL.SqlWhereParam("FileName", fileName))
            alist.Add(New DAL.SqlWhereParam("FileExt", fileExt))
            alist.Add(New DAL.SqlWhereParam("UserName", userName))
            alist.Add(New DAL.SqlWhereParam("ServerID", serverID))

            Dim id As String = ScalarFieldValue(alist, "ID", "").ToString
            If id = "" Then Return Nothing
            Dim media As HDMedia = Provider.NewHDMedia
            media.ID = CInt(id)
            Me.Data = media
            If SelectSingleInstance() Then
                Return Data
            Else
                Return Nothing
            End If

        End Function

        Public Function UpdatePackCountByID2(ByVal id2 As String) As Boolean
            ' PackCount is incremented on the record found by ID2 and saved through the provider's
            ' HDMedias with UpdateInstance(True). An unknown ID2 returns False.
            Dim media As Media.IMedia = GetMediaById2(id2)

            If media Is Nothing Then
                Return False
            Else
                media.PackCount += 1

                Provider.HDMedias.Data = media
                If Provider.HDMedias.UpdateInstance(True) Then
                    Return True
                Else
                    Return False
                End If

            End If

        End Function


        Function UpdateCommentCountByID2(ByVal ids As String) As Boolean
            ' Works like UpdatePackCountByID2 for CommentCount, but stores the found record in the
            ' media field and saves with UpdateInstance() without the True argument.
            media = GetMediaById2(ids)
            If media Is Nothing Then
                Return False
            Else
                media.CommentCount += 1

                Provider.HDMedias.Data = media
                If Provider.HDMedias.UpdateInstance() Then
                    Return True
                Else
                    Return False
                End If
            End If
        End Function
    End Class

End Namespace
