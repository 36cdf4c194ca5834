' Describes one row of daily site totals in the DT_Count table: an ID plus counters for logins,
' comments, media, plays and registrations, and the day they belong to. Each property setter
' stores the value and then calls Updated with the same index given in that property's
' DataAttribute. DTCountService loads, creates and increments these records.
Imports Zenvanex.DAL
Imports Zenvanex.DAL.ComponentModel
Imports ZenvaNex.ComponentModel
Namespace DTCount
Public Class DTCount
    Inherits DataBase
    Implements IDTCount


    ''' <summary>
    ''' Seven matches the seven distinct DataAttribute indices used below, 0 through 6, so a new
    ''' column needs this raised and the next free index.
    ''' </summary>
    Public Overrides ReadOnly Property Columns() As Integer
        Get
            Return 7
        End Get
    End Property

    Public Overrides ReadOnly Property TableName() As String
        Get
            Return "DT_Count"
        End Get
    End Property

    ''' <summary>
    ''' Each new record starts with a fresh random Guid; GetDTCountByTodayDate overwrites it through
    ''' the ID setter when a row for the day already exists.
    ''' </summary>
    Private _ID As Guid = Guid.NewGuid()

    <DataAttribute(0, DataType.Guid)> _
    Public Property ID() As Guid Implements IDTCount.ID
        Get
            Return _ID
        End Get
        Set(ByVal Value As Guid)
            _ID = Value
            Updated(0)
        End Set
    End Property


    Private _LoginCount As Int32

    ''' <summary>
    ''' Indices are not in declaration order: CommentCount is 1, LoginCount 2, MediaCount 3,
    ''' PlayCount 4 and RegisterCount 5, and each setter must pass its own attribute's index to
    ''' Updated.
    ''' </summary>
    <DataAttribute(2)> _
    <EditAttribute(True, "登陆总数", True)> _
    Public Property LoginCount() As Integer Implements IDTCount.LoginCount
        Get
            Return _LoginCount
        End Get
        Set(ByVal Value As Integer)
            _LoginCount = Value
            Updated(2)
        End Set
    End Property


    Private _RegisterCount As Int32

    <DataAttribute(5)> _
    <EditAttribute(True, "注册总数", True)> _
    Public Property RegisterCount() As Integer Implements IDTCount.RegisterCount
        Get
            Return _RegisterCount
        End Get
        Set(ByVal Value As Integer)
            _RegisterCount = Value
            Updated(5)
        End Set
    End Property


    Private _MediaCount As Int32

    <DataAttribute(3)> _
    <EditAttribute(True, "视频总数", True)> _
    Public Property MediaCount() As Integer Implements IDTCount.MediaCount
        Get
            Return _MediaCount
        End Get
        Set(ByVal Value As Integer)
            _MediaCount = Value
            Updated(3)
        End Set
    End Property

    Private _CommentCount As Int32

    <DataAttribute(1)> _
    <EditAttribute(True, "评论总数", True)> _
    Public Property CommentCount() As Integer Implements IDTCount.CommentCount
        Get
            Return _CommentCount
        End Get
        Set(ByVal Value As Integer)
            _CommentCount = Value
            Updated(1)
        End Set
    End Property
    Private _TodayDate As DateTime

    ''' <summary>
    ''' DTCountService.CreateInstance cuts this to midnight before insert, and lookups compare it
    ''' only as a yyyy-MM-dd string.
    ''' </summary>
    <DataAttribute(6)> _
    <EditAttribute(True, "总计日期", True)> _
    Public Property TodayDate() As DateTime Implements IDTCount.TodayDate
        Get
            Return _TodayDate
        End Get
        Set(ByVal Value As DateTime)
            _TodayDate = Value
            Updated(6)
        End Set
    End Property
    Private _PlayCount As Int32

    <DataAttribute(4)> _
    <EditAttribute(True, "播放总数", True)> _
    Public Property PlayCount() As Integer Implements IDTCount.PlayCount
        Get
            Return _PlayCount
        End Get
        Set(ByVal Value As Integer)
            _PlayCount = Value
            Updated(4)
        End Set
    End Property

End Class
End Namespace
