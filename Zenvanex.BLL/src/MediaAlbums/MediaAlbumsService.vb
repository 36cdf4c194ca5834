' Album operations built on InstancesBase: approval and recommendation flags set by album name,
' top-N and paged lists, duplicate-name checks within a channel, image lookup and counter updates.
' Data holds one current record, created lazily by Provider. The by-ID methods assign a new record
' with only its ID to the provider's MediaAlbumsService.Data before they select and update.
' CreateInstance inserts a record and, on success, updates the owner's album count through the
' UserData provider.
Imports Zenvanex.DAL
Imports Zenvanex.BLL.Log
Namespace MediaAlbums
    Public Class MediaAlbumsService
        Inherits InstancesBase


        Private albums As MediaAlbums
        Public Overrides Property Data() As IData
            Get
                If albums Is Nothing Then albums = Provider.NewMediaAlbums
                Return albums
            End Get
            Set(ByVal value As IData)
                albums = value
            End Set
        End Property

        ''' <summary>
        ''' Selects rows whose Name equals Name exactly. If at least one comes back, it sets
        ''' IsApproved on album to auth and writes album with sqlOp.Update. The result is True only
        ''' when that update reports one or more affected rows; no match gives False without writing
        ''' anything.
        ''' </summary>
        Public Function AuthentUser(ByVal Name As String, Optional ByVal auth As Boolean = True) As Boolean
            Dim sqlWhereList As New ArrayList
            Dim sqlWhere As SqlWhereParam
            sqlWhere = New SqlWhereParam("Name", Name, SqlWhereType.Equals, LogicType.None)
            sqlWhereList.Add(sqlWhere)
            Dim album As New MediaAlbums
            If sqlOp.Selects(album, sqlWhereList, 0, "").Rows.Count > 0 Then
                album.IsApproved = auth
                Return sqlOp.Update(album) > 0
            End If
            Return False
        End Function


        ''' <summary>
        ''' TotAlbums, MonthAlbums and WeekAlbums each return the first count rows ordered by one
        ''' counter, highest first.
        ''' </summary>
        Public Function TotAlbums(ByVal count As Integer) As DataTable
            Return SelectTop(count, "TotalView DESC")
        End Function
        Public Function MonthAlbums(ByVal count As Integer) As DataTable
            Return SelectTop(count, "MonthUpdate DESC")
        End Function
        Public Function WeekAlbums(ByVal count As Integer) As DataTable
            Return SelectTop(count, "WeekUpdate DESC")
        End Function

        ''' <summary>
        ''' Same select-then-update pattern as AuthentUser, but stores auth in IsBest.
        ''' </summary>
        Public Function IsBestAlbums(ByVal Name As String, Optional ByVal auth As Boolean = True) As Boolean
            Dim sqlWhereList As New ArrayList
            Dim sqlWhere As SqlWhereParam
            sqlWhere = New SqlWhereParam("Name", Name, SqlWhereType.Equals, LogicType.None)
            sqlWhereList.Add(sqlWhere)
            Dim album As New MediaAlbums
            If sqlOp.Selects(album, sqlWhereList, 0, "").Rows.Count > 0 Then
                album.IsBest = auth
                Return sqlOp.Update(album) > 0
            End If
            Return False
        End Function
        ''' <summary>
        ''' Filters the Name column with Contains and pages the result in the order given by oder.
        ''' PageCount is ByRef and is passed on to GetPageInstanceByWhereList.
        ''' </summary>
        Public Function getAlbumsByUserName(ByVal CurrentPage As Integer, ByVal PageSize As Integer, ByRef PageCount As Integer, ByVal Name As String, ByVal oder As String) As DataTable
            Dim sqlWhereList As New ArrayList
            Dim sqlWhere As SqlWhereParam
            sqlWhere = New SqlWhereParam("Name", Name, SqlWhereType.Contains, LogicType.None)
            sqlWhereList.Add(sqlWhere)
            Dim album As New MediaAlbums
            Return GetPageInstanceByWhereList(CurrentPage, PageSize, PageCount, sqlWhereList, oder)

        End Function


        ''' <summary>
        ''' Has an empty body, so the WriteLog call in CreateInstance records nothing for albums.
        ''' </summary>
        Public Overrides Sub WriteLog(ByVal idate As IData, ByVal type As Zenvanex.DAL.LogType, Optional ByVal where As String = "")

        End Sub
        ''' <summary>
        ''' Name and ChannelID must both match, so the same name may exist in different channels.
        ''' rejectID keeps the record being edited out of the count.
        ''' </summary>
        Public Function ExistByName(ByVal Name As String, ByVal channelID As String, Optional ByVal rejectID As String = "") As Boolean

            Dim sqlWhereList As New ArrayList
            Dim sqlWhere As SqlWhereParam

            sqlWhere = New SqlWhereParam("Name", Name, SqlWhereType.Equals, LogicType.None)
            sqlWhereList.Add(sqlWhere)
            sqlWhere = New SqlWhereParam("ChannelID", channelID, SqlWhereType.Equals, LogicType.And)
            sqlWhereList.Add(sqlWhere)
            If Not ZenvaNex.String.IsNullOrEmpty(rejectID) Then

                sqlWhere = New SqlWhereParam("ID", rejectID, SqlWhereType.NotEquals, LogicType.And)
                sqlWhereList.Add(sqlWhere)

            End If

            Return GetCount(sqlWhereList) > 0
        End Function
        ''' <summary>
        ''' id must be Guid text, or New Guid throws. When no row loads, the ImageUrl of the record
        ''' built here, which has only its ID set, is returned.
        ''' </summary>
        Public Function GetImgUrl(ByVal id As String) As String

            Dim album As MediaAlbums = Provider.NewMediaAlbums
            album.ID = New Guid(id)
            Provider.MediaAlbumsService.Data = album
            If Provider.MediaAlbumsService.SelectSingleInstance Then album = Provider.MediaAlbumsService.Data
            Return album.ImageUrl
        End Function

        ''''''''''''''''''更新总访问数
        Public Function UpdateTotalViewByID(ByVal artID As String) As Boolean
            Dim art As MediaAlbums = Provider.NewMediaAlbums
            art.ID = New Guid(artID)
            Provider.MediaAlbumsService.Data = art
            If SelectSingleInstance() Then

                ' Adds one view and writes the record with UpdateInstance(True). The result is
                ' False when the select or the update fails.
                art.TotalView += 1
                If UpdateInstance(True) Then

                    Return True
                End If
            End If
            Return False
        End Function

        ''''''''''''''''''更新文件总数
        Public Function UpdateFileCountByID(ByVal artID As String) As Boolean
            Dim art As MediaAlbums = Provider.NewMediaAlbums
            art.ID = New Guid(artID)
            Provider.MediaAlbumsService.Data = art
            If SelectSingleInstance() Then
                ''''''''''''''' 更新今日访问数
                Dim lastdate As Date
                ' Day rollover: on the same calendar date today's count rises; on the next date it
                ' moves to YestodayUpdate, after a longer gap YestodayUpdate becomes 0, and today restarts at 1.
                lastdate = art.LastUpdate
                Dim nowDate As Date = Now


                If lastdate.Date = nowDate.Date Then
                    art.TodayUpdate += 1

                ElseIf lastdate.Date = nowDate.Date.AddDays(-1) Then
                    art.YestodayUpdate = art.TodayUpdate
                    art.TodayUpdate = 1
                Else
                    art.YestodayUpdate = 0
                    art.TodayUpdate = 1

                End If
                ''''''''''''计算周更新
                Dim daysSinceMonday As Integer
                Dim firstDay As Date
                ' ToString("d") on a DayOfWeek gives its number, Sunday 0 to Saturday 6; shifted so
                ' daysSinceMonday runs 0 to 6. On a Wednesday it is 2, so firstDay is
                ' midnight of the Monday two days earlier.
                daysSinceMonday = (CInt(nowDate.DayOfWeek.ToString("d")) + 6) Mod 7
                firstDay = nowDate.Date.AddDays(-daysSinceMonday)
                Dim sinceFirstDay As TimeSpan
                sinceFirstDay = lastdate.Date.Subtract(firstDay)

                ' It is the same week when the last update lies 0 to 6 whole days after firstDay;
                ' otherwise the week count restarts at 1. IIf evaluates both arguments, which has
                ' no side effect here.
                art.WeekUpdate = IIf(sinceFirstDay.Days < 7 And sinceFirstDay.Days > -1, art.WeekUpdate + 1, 1)

                ' The month count continues only when both year and month match. If LastUpdate is
                ' in March and now is in the same March, it adds one; if now is in April, or in
                ' March of a later year, it restarts at 1.
                art.MonthUpdate = IIf(lastdate.Year = nowDate.Year And lastdate.Month = nowDate.Month, art.MonthUpdate + 1, 1)
                ' LastUpdate is overwritten only after lastdate was read for the day, week and
                ' month checks above. Stamping it earlier would make every check compare the
                ' current date with itself.
                art.FileCount += 1
                art.NewCount += 1
                art.LastUpdate = nowDate


                If UpdateInstance(True) Then


                    Return True

                End If
            End If
            Return False
        End Function

        ''' <summary>
        ''' Declared without a return type, so the Boolean is returned as Object. The user's album
        ''' count is updated and the log written only after Insert reports at least one row.
        ''' </summary>
        Public Overloads Function CreateInstance(ByVal idate As Zenvanex.DAL.IData)

            Dim album As IMediaAlbums = idate
            Dim result As Boolean = sqlOp.Insert(idate) > 0

            If result Then
                Zenvanex.BLL.UserData.Provider.UserDatas.UpdateAlbumCountByUser(album.UserName)

                WriteLog(idate, Zenvanex.DAL.LogType.Add)

            End If

            Return result
        End Function

    End Class
End Namespace
