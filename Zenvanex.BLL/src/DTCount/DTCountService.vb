' Keeps one DT_Count row per calendar day and bumps its counters: each Update method finds or
' creates the row for the given day, adds one to a single counter, makes that record current and
' calls UpdateInstance. Days are matched by formatting dates with DateFormat, so the time of day
' is ignored. The current record lives in the Data property, which the Update methods and
' GetDTCountByTodayDate both reassign, and the shared CountLock serializes these steps across
' every service instance in the process.
Imports Zenvanex.DAL
Namespace DTCount
Public Class DTCountService
    Inherits InstancesBase
    Public Const DateFormat As String = "yyyy-MM-dd"
    Private Count As DTCount
    ''' <summary>
    ''' Shared rather than per instance, so two service objects cannot interleave the read and the
    ''' save of the same day's counter.
    ''' </summary>
    Private Shared ReadOnly CountLock As New Object
    ''' <summary>
    ''' The getter lazily creates an empty DTCount; the setter needs a DTCount or Nothing, because
    ''' the IData value is narrowed to that type.
    ''' </summary>
    Public Overrides Property Data() As IData
        Get
            If Count Is Nothing Then
                Count = New DTCount
            End If
            Return Count
        End Get
        Set(ByVal value As IData)
            Count = value
        End Set
    End Property
    ''' <summary>
    ''' 更新登陆点击总数
    ''' </summary>
    Public Function UpdateLoginCount(ByVal todayDate As DateTime) As Boolean
        SyncLock CountLock
        Dim Data As DTCount
        ' If this returns Nothing, the increment below throws a NullReferenceException.
        Data = GetDTCountByTodayDate(todayDate)
        Data.LoginCount += 1

        ' UpdateInstance takes no record, so the incremented object has to be made current before
        ' it is called; its Boolean result is returned as is.
        Me.Data = Data
        Return UpdateInstance(False)
        End SyncLock
    End Function
    ''' <summary>
    ''' 更新注册点击总数
    ''' </summary>
    Public Function UpdateRegisterCount(ByVal todayDate As DateTime) As Boolean
        SyncLock CountLock
        Dim Data As DTCount
        Data = GetDTCountByTodayDate(todayDate)
        Data.RegisterCount += 1

        Me.Data = Data
        Return UpdateInstance(False)
        End SyncLock
    End Function
    ''' <summary>
    ''' 更新播放点击总数
    ''' </summary>
    Public Function UpdatePlayerCount(ByVal todayDate As DateTime) As Boolean
        SyncLock CountLock
        Dim Data As DTCount
        Data = GetDTCountByTodayDate(todayDate)
        Data.PlayCount += 1

        Me.Data = Data
        Return UpdateInstance(False)
        End SyncLock
    End Function
    ''' <summary>
    ''' 更新评论点击总数
    ''' </summary>
    Public Function UpdateCommentCount(ByVal todayDate As DateTime) As Boolean
        SyncLock CountLock
        Dim Data As DTCount
        Data = GetDTCountByTodayDate(todayDate)
        Data.CommentCount += 1

        Me.Data = Data
        Return UpdateInstance(False)
        End SyncLock
    End Function
    ''' <summary>
    ''' 更新视频上传点击总数
    ''' </summary>
    Public Function UpdateUploadCount(ByVal todayDate As DateTime) As Boolean
        SyncLock CountLock
        Dim Data As DTCount
        Data = GetDTCountByTodayDate(todayDate)
        Data.MediaCount += 1

        Me.Data = Data
        Return UpdateInstance(False)
        End SyncLock
    End Function
    Public Function GetDTCountByTodayDate(ByVal todayDate As DateTime) As DTCount
        Dim Data As DTCount
        Data = Provider.NewDTCount
        Dim id As String
        Dim Wheres As New ArrayList
        Wheres.Add(New SqlWhereParam("TodayDate", todayDate.ToString(DateFormat)))
        ' An empty string means no row exists for that day; the new row is inserted and the method
        ' calls itself to read it back with its stored ID.
        id = ScalarFieldValue(Wheres, "ID", "").ToString
        If String.IsNullOrEmpty(id) Then
            Data.TodayDate = todayDate
            CreateInstance(Data)
            Return GetDTCountByTodayDate(todayDate)
        End If
        Data.ID = New Guid(id)
        Me.Data = Data
        ' Data becomes the current record with only its ID set; it is returned when
        ' SelectSingleInstance reports success, otherwise Nothing.
        If SelectSingleInstance() Then
            Return Data
        End If
        Return Nothing
    End Function
    Public Function getCountByDate(ByVal startTime As DateTime, ByVal endTime As DateTime) As DataTable
        Dim Table As New DataTable
        Dim Wheres As New ArrayList
        ' Both bounds are reduced to day strings, so the times on startTime and endTime are
        ' ignored and rows on both end days are included; results come newest first.
        Wheres.Add(New SqlWhereParam("TodayDate", startTime.ToString(DateFormat), SqlWhereType.ThenOrEqual, LogicType.And))
        Wheres.Add(New SqlWhereParam("TodayDate", endTime.ToString(DateFormat), SqlWhereType.LessOrEqual, LogicType.And))
        Table = SelectsInstance(Wheres, "TodayDate DESC")
        Return Table
    End Function
    Public Function CreateInstance(ByVal idate As IData) As Object
        Dim Counts As DTCount = idate
        ' Assigning the formatted string back to a DateTime parses it again and drops the time: a
        ' value at 14:05 becomes 00:00 on the same day.
        Counts.TodayDate = Counts.TodayDate.ToString(DateFormat)
        idate = Counts
        Dim re As Boolean = sqlOp.Insert(idate) > 0
        If re Then
            Me.WriteLog(idate, LogType.CreateInstance)
        End If
        Return re
    End Function

    ''' <summary>
    ''' The body is empty, so WriteLog calls on this service, such as the one in CreateInstance,
    ''' write nothing.
    ''' </summary>
    Public Overrides Sub WriteLog(ByVal idate As IData, ByVal type As LogType, Optional ByVal where As String = "")

    End Sub

End Class
End Namespace
