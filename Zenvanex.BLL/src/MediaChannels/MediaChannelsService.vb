' Channel operations built on InstancesBase: name checks, name and image lookups by ID, a top-N
' list by FileCount, and a counter update for each added file. Methods that load by ID assign a
' new record to the provider's MediaChannelsService.Data inside a SyncLock on that service. This
' keeps the assign, select and read steps together for callers that lock the same object.
Imports Zenvanex.DAL

Namespace MediaChannels
    Public Class MediaChannelsService
        Inherits InstancesBase

        Private MediaChan As MediaChannels
        Public Overrides Property Data() As IData
            Get
                If MediaChan Is Nothing Then MediaChan = Provider.NewMediaChannels
                Return MediaChan
            End Get
            Set(ByVal value As IData)
                MediaChan = value
            End Set
        End Property
        Public Overrides Sub WriteLog(ByVal idate As IData, ByVal type As Zenvanex.DAL.LogType, Optional ByVal where As String = "")

        End Sub

        ''' <summary>
        ''' id must be Guid text, or New Guid throws. If no row loads, the ImageUrl of the record
        ''' built here, which has only its ID set, is returned.
        ''' </summary>
        Public Function GetImgUrl(ByVal id As String) As String

            Dim channel As MediaChannels = Provider.NewMediaChannels
            channel.ID = New Guid(id)
            SyncLock Provider.MediaChannelsService
                Provider.MediaChannelsService.Data = channel
                If Provider.MediaChannelsService.SelectSingleInstance Then channel = Provider.MediaChannelsService.Data
            End SyncLock

            Return channel.ImageUrl
        End Function

        Public Function FileCountChannels(ByVal count As Integer) As DataTable
            Return SelectTop(count, "FileCount DESC")
        End Function

        Public Function ExistByName(ByVal Name As String, Optional ByVal rejectID As String = "") As Boolean

            Dim sqlWhereList As New ArrayList
            Dim sqlWhere As SqlWhereParam

            sqlWhere = New SqlWhereParam("Name", Name, SqlWhereType.Equals, LogicType.None)
            sqlWhereList.Add(sqlWhere)

            If Not ZenvaNex.String.IsNullOrEmpty(rejectID) Then

                sqlWhere = New SqlWhereParam("ID", rejectID, SqlWhereType.NotEquals, LogicType.And)
                sqlWhereList.Add(sqlWhere)

            End If

            Return GetCount(sqlWhereList) > 0
        End Function
        ''' <summary>
        ''' Returns the Name column of the row whose ID equals id, as the text form of the value
        ''' ScalarFieldValue gives back.
        ''' </summary>
        Public Function GetChannelNameByID(ByVal id As String) As String
            Dim sqlWhereList As New ArrayList
            Dim sqlWhere As SqlWhereParam

            sqlWhere = New SqlWhereParam("ID", id, SqlWhereType.Equals, LogicType.None)
            sqlWhereList.Add(sqlWhere)

            Return ScalarFieldValue(sqlWhereList, "Name", "").ToString

        End Function
        ''' <summary>
        ''' Unlike the album version, it keeps no day, week or month counters: it adds one to
        ''' FileCount and NewCount and sets a new LastUpdate. A Return inside the SyncLock still
        ''' releases the lock.
        ''' </summary>
        Public Function UpdateFileCountByID(ByVal artID As String) As Boolean
            Dim art As MediaChannels = Provider.NewMediaChannels
            art.ID = New Guid(artID)
            SyncLock Provider.MediaChannelsService
            Provider.MediaChannelsService.Data = art
            If SelectSingleInstance() Then
                ''''''''' 更新 未阅读数量
                Dim nowDate As Date = Now

                art.FileCount += 1
                art.NewCount += 1
                art.LastUpdate = nowDate


                If UpdateInstance(True) Then

                    Return True
                End If
            End If
            End SyncLock
            Return False
        End Function

    End Class
End Namespace
