' Business logic for HD media albums. Its methods build SqlWhereParam lists and sort strings, then
' pass them to the paging, top-N, count, select and update calls it inherits from InstancesBase.
' Each single-album method loads the album through the shared service that Provider returns,
' changes its counters in memory and writes it back, so that service's Data is state every caller
' shares. Inserts and writes are logged through WriteLog, which forwards to Logs.Write, and a
' successful insert also refreshes the owner's album count.
Imports Zenvanex.DAL
Imports Zenvanex.DAL.ComponentModel
Imports ZenvaNex.ComponentModel
Imports System.Web
Imports Zenvanex.BLL.Log
Imports Zenvanex.AuthUtility
Imports Zenvanex.BLL.MediaAlbums

Namespace HDMediaAlbums

    Public Class HDMediaAlbumsService
        Inherits Zenvanex.DAL.InstancesBase
        ''' <summary>
        ''' Backing field for Data. The getter creates an empty album whenever this is Nothing, so
        ''' Data never returns Nothing. A value set through Data must be an HDMediaAlbums, or the
        ''' implicit conversion throws.
        ''' </summary>
        Private HDAlbums As HDMediaAlbums

        Public Overrides Property Data() As Zenvanex.DAL.IData
            Get
                If HDAlbums Is Nothing Then
                    HDAlbums = New HDMediaAlbums
                End If
                Return HDAlbums
            End Get
            Set(ByVal value As Zenvanex.DAL.IData)
                HDAlbums = value
            End Set
        End Property

        ''' <summary>
        ''' 得到图集列表信息
        ''' </summary>
        Public Function getAlbumsByUserName(ByVal CurrentPage As Integer, ByVal PageSize As Integer, ByRef PageCount As Integer, ByVal Name As String, ByVal oder As String) As DataTable
            ' The only filter is a Like match on the Name column, with no leading logic operator.
            ' oder is passed through as the sort clause, and the paging call fills PageCount by
            ' reference.
            Dim whereItems As New ArrayList
            Dim whereparam As New SqlWhereParam("Name", Name, SqlWhereType.Like, LogicType._None)
            whereItems.Add(whereparam)
            Dim album As New HDMediaAlbums
            Dim result As DataTable
            result = GetPageInstanceByWhereList(CurrentPage, PageSize, PageCount, whereItems, oder)
            Return result
        End Function
        ''' <summary>
        ''' Returns up to count albums, the most viewed first.
        ''' </summary>
        Public Function TotHDAlbums(ByVal count As Integer) As DataTable
            Dim result As DataTable
            result = Me.SelectTop(count, "TotalView DESC")
            Return result
        End Function

        ''' <summary>
        ''' WeekUpdate is reset to 1 in the first update of each week by UpdateFileCountByID, so
        ''' this ranks albums by the current week's additions.
        ''' </summary>
        Public Function WeekHDAlbums(ByVal count As Integer) As DataTable
            Dim result As DataTable
            result = Me.SelectTop(count, "WeekUpdate DESC")
            Return result
        End Function
        ''' <summary>
        ''' An empty where makes Logs.Write list the record's fields. A non-empty where makes it
        ''' write a batch entry with the table name and that condition.
        ''' </summary>
        Public Overrides Sub WriteLog(ByVal idate As Zenvanex.DAL.IData, ByVal type As Zenvanex.DAL.LogType, Optional ByVal where As String = "")
            Zenvanex.BLL.Log.Provider.Logs.Write(idate, type, where)
        End Sub

        ''' <summary>
        ''' Asks for page 1 only so that the ByRef count is filled with the page count. The returned
        ''' rows are discarded.
        ''' </summary>
        Public Function GetPageCount(ByVal pageSize As Integer) As Integer
            Dim count As Integer
            GetPageInstance(1, pageSize, count, "")
            Return count
        End Function

        Public Function GetImgUrl(ByVal id As String) As String
            ' New Guid throws FormatException on a malformed id. If the select fails, the fresh
            ' item is returned, so the result is the ImageUrl of an object that holds only the ID.
            Dim conItem As HDMediaAlbums = Provider.NewHDMediaAlbums
            conItem.ID = New Guid(id)
            Provider.HDMediaAlbumsService.Data = conItem
            If Provider.HDMediaAlbumsService.SelectSingleInstance Then
                conItem = Provider.HDMediaAlbumsService.Data
            End If
            Return conItem.ImageUrl
        End Function

        Public Function ExistByName(ByVal Name As String, ByVal channelID As String, Optional ByVal rejectID As String = "") As Boolean
            ' True when another row has exactly this Name in the same ChannelID. A non-empty
            ' rejectID excludes that row, so an album being edited does not clash with its own
            ' name.
            Dim whereItems As New ArrayList
            Dim whereparam As New SqlWhereParam("Name", Name, SqlWhereType.Equal, LogicType._None)
            whereItems.Add(whereparam)
            whereparam = New SqlWhereParam("ChannelID", channelID, SqlWhereType.Equal, LogicType._And)
            whereItems.Add(whereparam)

            If Not ZenvaNex.String.IsNullOrEmpty(rejectID) Then
                whereparam = New SqlWhereParam("ID", rejectID, SqlWhereType.NotEqual, LogicType._And)
                whereItems.Add(whereparam)
            End If

            Dim count As Integer = Me.GetCount(whereItems)
            Return count > 0
        End Function
        ''' <summary>
        ''' 图集访问量更新
        ''' </summary>
        ''' <param name="artID">图集ID</param>
        ''' <returns>布尔</returns>
        Public Function UpdateTotalViewByID(ByVal artID As String) As Boolean

            Dim conItem As HDMediaAlbums = Provider.NewHDMediaAlbums
            conItem.ID = New Guid(artID)

            ' The album becomes Data of the shared service before SelectSingleInstance runs.
            ' TotalView is then raised by one and saved. False is returned if either the select or
            ' the update fails.
            Provider.HDMediaAlbumsService.Data = conItem
            If Me.SelectSingleInstance Then
                conItem.TotalView += 1
                If UpdateInstance(False) Then
                    Return True
                End If
            End If
            Return False
        End Function


        ''' <summary>
        ''' 更新统计今日，本周，本月，更新量，昨日，最后更新日期，总量
        ''' </summary>
        Public Function UpdateFileCountByID(ByVal artID As String) As Boolean
            Dim conItem As HDMediaAlbums = Provider.NewHDMediaAlbums
            conItem.ID = New Guid(artID)
            Provider.HDMediaAlbumsService.Data = conItem
            If Me.SelectSingleInstance Then
                Dim lastUpdate As Date = conItem.LastUpdate
                Dim today As Date = DateAndTime.Now
                ' On a new day the old today count moves to YestodayUpdate if the last update was
                ' yesterday; otherwise YestodayUpdate becomes 0.
                If lastUpdate.Date = today.Date Then
                    conItem.TodayUpdate += 1
                Else
                    conItem.YestodayUpdate = IIf(lastUpdate.Date = today.Date.AddDays(-1), conItem.TodayUpdate, 0)
                    conItem.TodayUpdate = 1
                End If
                ' DayOfWeek formatted with "d" gives its number, Sunday 0 to Saturday 6. On
                ' Wednesday (3) firstDay is today minus 2 days, the Monday. Sunday (0) counts as 7,
                ' so firstDay is the Monday before it, at midnight, as the last update's date is.
                Dim dayNumber As Integer = today.DayOfWeek.ToString("d")
                If dayNumber = 0 Then dayNumber = 7
                Dim firstDay As Date = today.Date.AddDays(1 - dayNumber)
                ' Example: today is a Wednesday, so firstDay is that week's Monday. A last update
                ' on the Tuesday gives 1 day, which is within 0 to 6, so WeekUpdate grows. A last
                ' update on the Sunday before gives -1, so WeekUpdate restarts at 1.
                Dim sinceFirstDay As TimeSpan = lastUpdate.Date.Subtract(firstDay)
                conItem.WeekUpdate = IIf(sinceFirstDay.Days < 7 And sinceFirstDay.Days > -1, conItem.WeekUpdate + 1, 1)
                ' Both the year and the month must match. A last update in December with today in
                ' January resets MonthUpdate to 1, even though the two dates are one day apart.
                conItem.MonthUpdate = IIf(lastUpdate.Year = today.Year And lastUpdate.Month = today.Month, conItem.MonthUpdate + 1, 1)
                ' NewCount and FileCount only grow here. Nothing in this method resets them.
                conItem.NewCount += 1

                '新增加图片总数
                conItem.FileCount += 1
                ' Set only after all the comparisons above. Moving it earlier would make every
                ' period look current and stop any counter from resetting.
                conItem.LastUpdate = today
                If UpdateInstance(True) Then

                    Return True
                End If
            End If
            Return False
        End Function

        ''' <summary>
        ''' An insert counts as successful only if sqlOp.Insert reports more than zero rows. The
        ''' owner's album count is refreshed and the Add log is written only after that, and the
        ''' Boolean is returned boxed as Object.
        ''' </summary>
        Public Overloads Function CreateInstance(ByVal idate As DAL.IData) As Object
            Dim result As Boolean
            ' idate must implement IMediaAlbums, or this conversion throws before anything is
            ' inserted.
            Dim item As IMediaAlbums = idate
            result = sqlOp.Insert(idate) > 0
            If result = True Then
                UserData.Provider.UserDatas.UpdateAlbumCountByUser(item.UserName)
                WriteLog(idate, DAL.LogType.Add, "")
            End If
            Return result
        End Function

    End Class

    ''' <summary>
    ''' Singleton built once in the shared field; the private constructor blocks other instances.
    ''' Lookups go to ProviderBase under the "BLL" and "HDMediaAlbums" keys.
    ''' </summary>
    Public Class Provider
        Inherits ZenvaNex.Activator.ProviderBase
        Private Shared _Instance As Provider = New Provider
        Private Sub New()
            MyBase.New("BLL", "HDMediaAlbums")
        End Sub

        ''' <summary>
        ''' New album objects come from ProviderBase under the name "HDMediaAlbums", not from New.
        ''' </summary>
        Public Shared Function NewHDMediaAlbums() As IMediaAlbums
            Return _Instance.NewInstance(Of HDMediaAlbums)("HDMediaAlbums")
        End Function

        ''' <summary>
        ''' Every caller gets the instance ProviderBase keeps under this name, which is why its Data
        ''' is shared state.
        ''' </summary>
        Public Shared ReadOnly Property HDMediaAlbumsService() As HDMediaAlbumsService
            Get
                Return _Instance.GetInstance(Of HDMediaAlbumsService)("HDMediaAlbumsService")
            End Get
        End Property
    End Class

End Namespace
