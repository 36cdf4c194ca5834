' Business logic for HD media channels. Its queries pass filters and sort strings to the
' InstancesBase calls, and its writes log through Logs.Write. The single-channel methods set the
' shared provider service's Data to a channel, select it and optionally update it. They do this
' inside a SyncLock on that shared instance, so the three steps are not interleaved with another
' thread using the same service.
Imports Zenvanex.DAL
Imports Zenvanex.DAL.ComponentModel
Imports ZenvaNex.ComponentModel
Imports System.Web
Imports Zenvanex.BLL.Log
Imports Zenvanex.AuthUtility
Imports Zenvanex.BLL.MediaChannels

Namespace HDMediaChannels
    Public Class HDMediaChannelsService
        Inherits Zenvanex.DAL.InstancesBase

        ''' <summary>
        ''' Backing field for Data, created empty on first read, so Data never returns Nothing.
        ''' </summary>
        Private hdmeiaCh As HDMediaChannels
        Public Overrides Property Data() As Zenvanex.DAL.IData
            Get
                If hdmeiaCh Is Nothing Then
                    hdmeiaCh = New HDMediaChannels
                End If
                Return hdmeiaCh
            End Get
            Set(ByVal value As Zenvanex.DAL.IData)
                hdmeiaCh = value
            End Set
        End Property

        Public Overrides Sub WriteLog(ByVal idate As Zenvanex.DAL.IData, ByVal type As DAL.LogType, Optional ByVal where As String = "")
            Zenvanex.BLL.Log.Provider.Logs.Write(idate, type, where)
        End Sub

        ''' <summary>
        ''' 得到主页显示的频道(主页)
        ''' </summary>
        Public Function GetChannelTop(ByVal num As Integer) As DataTable
            Dim whereitems As New ArrayList
            ' Filters on ShowHome equal to 1. The empty sort string leaves the order to SelectTop.
            whereitems.Add(New SqlWhereParam("ShowHome", 1, SqlWhereType.Equal, LogicType._None))
            Dim result As DataTable = SelectTop(num, whereitems, "")
            Return result
        End Function
        ''' <summary>
        ''' 图片数大的图片库
        ''' </summary>
        Public Function FileCountHDChannels(ByVal count As Integer) As DataTable
            Dim result As DataTable
            ' The channels holding the most files come first.
            result = Me.SelectTop(count, "FileCount DESC")
            Return result
        End Function
        ''' <summary>
        ''' 新增图片数大的图片库
        ''' </summary>
        Public Function NewHDChannels(ByVal count As Integer) As DataTable
            Dim result As DataTable
            ' The channels with the most new files come first. NewCount only grows in
            ' UpdateFileCountByID.
            result = Me.SelectTop(count, "NewCount DESC")
            Return result
        End Function

        Public Function GetPageCount(ByVal pageSize As Integer) As Integer
            Dim count As Integer

            ' Page 1 is requested only to fill count by reference. The rows are discarded.
            GetPageInstance(1, pageSize, count, "")
            Return count
        End Function

        Public Function GetImgUrl(ByVal id As String) As String
            Dim conItem As HDMediaChannels = Provider.NewHDMediaChannels
            conItem.ID = New Guid(id)
            ' Setting Data and selecting must happen as one step, because another thread could
            ' replace Data on the shared service in between.
            SyncLock Provider.HDMediaChannelsService
                Provider.HDMediaChannelsService.Data = conItem

                If Provider.HDMediaChannelsService.SelectSingleInstance Then
                    ' If the select fails, conItem stays the fresh item, and the returned ImageUrl
                    ' is that object's.
                    conItem = Provider.HDMediaChannelsService.Data
                End If
            End SyncLock
            Return conItem.ImageUrl
        End Function

        Public Function ExistByName(ByVal Name As String, Optional ByVal rejectID As String = "") As Boolean
            Dim whereItems As New ArrayList
            ' Unlike the album check, this is not limited to one channel, so channel names are
            ' compared across every channel. A non-empty rejectID excludes the channel being
            ' edited.
            Dim whereparam As New SqlWhereParam("Name", Name, SqlWhereType.Equal, LogicType._None)
            whereItems.Add(whereparam)
            If Not ZenvaNex.String.IsNullOrEmpty(rejectID) Then
                whereparam = New SqlWhereParam("ID", rejectID, SqlWhereType.NotEqual, LogicType._And)
                whereItems.Add(whereparam)
            End If

            Dim count As Integer = Me.GetCount(whereItems)
            Return count > 0
        End Function
        ''' <summary>
        ''' 更新频道下图片数量，新的图片数量
        ''' </summary>
        Public Function UpdateFileCountByID(ByVal artID As String) As Boolean
            Dim conItem As HDMediaChannels = Provider.NewHDMediaChannels
            conItem.ID = New Guid(artID)
            ' Leaving through Return inside SyncLock still releases the lock.
            SyncLock Provider.HDMediaChannelsService
                Provider.HDMediaChannelsService.Data = conItem
                If Me.SelectSingleInstance Then
                    Dim today As Date = DateAndTime.Now
                    ' Unlike albums, channels keep no daily, weekly or monthly counters: only the
                    ' totals and the time of the last change are updated.
                    conItem.FileCount += 1
                    conItem.NewCount += 1
                    conItem.LastUpdate = today
                    If UpdateInstance(True) Then
                        Return True
                    End If
                End If
            End SyncLock
            Return False
        End Function

    End Class

    Public Class Provider
        Inherits ZenvaNex.Activator.ProviderBase
        Private Shared _Instance As Provider = New Provider
        Private Sub New()
            MyBase.New("BLL", "HDMediaChannels")
        End Sub

        Public Shared Function NewHDMediaChannels() As IMediaChannels
            Return _Instance.NewInstance(Of HDMediaChannels)("HDMediaChannels")
        End Function

        Public Shared ReadOnly Property HDMediaChannelsService() As HDMediaChannelsService
            Get
                Return _Instance.GetInstance(Of HDMediaChannelsService)("HDMediaChannelsService")
            End Get
        End Property
    End Class


End Namespace
