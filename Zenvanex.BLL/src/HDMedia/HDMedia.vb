' Maps one row of the DT_HDMedia_List table to an IMedia record: identity, owner, channel, album
' and server links, file details, view and other counters, flags and timestamps. Every property
' except Number stores its value and then calls Updated with the index from its DataAttribute. The
' setters only store values. No property derives or checks another, so counters, flags and dates
' stay exactly as callers set them.
Imports Zenvanex.DAL
Imports Zenvanex.DAL.ComponentModel
Imports ZenvaNex.ComponentModel
Imports System
Imports Zenvanex.BLL.Media
Namespace HDMedia
Public Class HDMedia
    Inherits DataBase
    Implements IMedia


    ''' <summary>
    ''' 38 equals the distinct DataAttribute indices 0 through 37; Number reuses index 0 and adds no
    ''' column.
    ''' </summary>
    Public Overrides ReadOnly Property Columns() As Integer
        Get
            Return 38
        End Get
    End Property

    Public Overrides ReadOnly Property TableName() As String
        Get
            Return "DT_HDMedia_List"
        End Get
    End Property
    ''' <summary>
    ''' Each new record gets a fresh random Guid for ID2 at construction, independent of the integer
    ''' ID, which starts at 0.
    ''' </summary>
    Private _ID2 As Guid = Guid.NewGuid()


    ''' <summary>
    ''' ID2 at index 1 is a second key alongside the integer ID, and neither setter touches the
    ''' other.
    ''' </summary>
    <DataAttribute(1)> _
    <EditAttribute(True, "V4.0 高清视频ID", True)> _
    Public Property ID2() As Guid Implements IMedia.ID2
        Get
            Return _ID2
        End Get
        Set(ByVal Value As Guid)
            _ID2 = Value
            Updated(1)
        End Set
    End Property


    Private _ID As Integer

    ''' <summary>
    ''' Index 0 is the integer key; DataType.Int32 is given explicitly here, while the other
    ''' attributes in this class pass only an index.
    ''' </summary>
    <DataAttribute(0, DataType.Int32)> _
    <EditAttribute(True, "高清视频ID", True)> _
    Public Property ID() As Integer Implements IMedia.ID
        Get
            Return _ID
        End Get
        Set(ByVal Value As Integer)
            _ID = Value
            Updated(0)
        End Set
    End Property


    ''' <summary>
    ''' UserName ties the record to its owner by name rather than by Guid, unlike ChannelID, AlbumID
    ''' and ServerID.
    ''' </summary>
    Private _UserName As String

    <DataAttribute(2)> _
    <EditAttribute(True, "用户名", True)> _
    Public Property UserName() As String Implements IMedia.UserName
        Get
            Return _UserName
        End Get
        Set(ByVal Value As String)
            _UserName = Value
            Updated(2)
        End Set
    End Property

    ''' <summary>
    ''' ChannelID, AlbumID and ServerID hold Guid links and stay Guid.Empty until set; nothing here
    ''' checks that the linked rows exist.
    ''' </summary>
    Private _ChannelID As Guid

    <DataAttribute(3)> _
    <EditAttribute(True, "频道ID", True)> _
    Public Property ChannelID() As Guid Implements IMedia.ChannelID
        Get
            Return _ChannelID
        End Get
        Set(ByVal Value As Guid)
            _ChannelID = Value
            Updated(3)
        End Set
    End Property


    Private _AlbumID As Guid

    <DataAttribute(4)> _
    <EditAttribute(True, "专辑ID", True)> _
    Public Property AlbumID() As Guid Implements IMedia.AlbumID
        Get
            Return _AlbumID
        End Get
        Set(ByVal Value As Guid)
            _AlbumID = Value
            Updated(4)
        End Set
    End Property


    Private _ServerID As Guid

    <DataAttribute(5)> _
    <EditAttribute(True, "文件服务器ID", True)> _
    Public Property ServerID() As Guid Implements IMedia.ServerID
        Get
            Return _ServerID
        End Get
        Set(ByVal Value As Guid)
            _ServerID = Value
            Updated(5)
        End Set
    End Property


    ''' <summary>
    ''' String fields such as Name stay Nothing until assigned.
    ''' </summary>
    Private _Name As String

    <DataAttribute(6)> _
    <EditAttribute(True, "视频名称", True)> _
    Public Property Name() As String Implements IMedia.Name
        Get
            Return _Name
        End Get
        Set(ByVal Value As String)
            _Name = Value
            Updated(6)
        End Set
    End Property


    Private _ImageUrl As String

    <DataAttribute(7)> _
    <EditAttribute(True, "封面路径", True)> _
    Public Property ImageUrl() As String Implements IMedia.ImageUrl
        Get
            Return _ImageUrl
        End Get
        Set(ByVal Value As String)
            _ImageUrl = Value
            Updated(7)
        End Set
    End Property


    ''' <summary>
    ''' Tag and Detail are free text with no length or format rule in this class.
    ''' </summary>
    Private _Tag As String

    <DataAttribute(8)> _
    <EditAttribute(True, "视频标签", True)> _
    Public Property Tag() As String Implements IMedia.Tag
        Get
            Return _Tag
        End Get
        Set(ByVal Value As String)
            _Tag = Value
            Updated(8)
        End Set
    End Property


    Private _Detail As String

    <DataAttribute(9)> _
    <EditAttribute(True, "视频简介", True)> _
    Public Property Detail() As String Implements IMedia.Detail
        Get
            Return _Detail
        End Get
        Set(ByVal Value As String)
            _Detail = Value
            Updated(9)
        End Set
    End Property


    Private _FileName As String

    <DataAttribute(10)> _
    <EditAttribute(True, "视频文件名", True)> _
    Public Property FileName() As String Implements IMedia.FileName
        Get
            Return _FileName
        End Get
        Set(ByVal Value As String)
            _FileName = Value
            Updated(10)
        End Set
    End Property


    ''' <summary>
    ''' FileExt is stored apart from FileName, and setting one never changes the other.
    ''' </summary>
    Private _FileExt As String

    <DataAttribute(11)> _
    <EditAttribute(True, "视频文件后缀", True)> _
    Public Property FileExt() As String Implements IMedia.FileExt
        Get
            Return _FileExt
        End Get
        Set(ByVal Value As String)
            _FileExt = Value
            Updated(11)
        End Set
    End Property


    Private _FileSize As DateTime

    <DataAttribute(12)> _
    <EditAttribute(True, "视频文件大小", True)> _
    Public Property FileSize() As DateTime Implements IMedia.FileSize
        Get
            Return _FileSize
        End Get
        Set(ByVal Value As DateTime)
            _FileSize = Value
            Updated(12)
        End Set
    End Property


    ''' <summary>
    ''' TotalView, TodayView, YestodayView, WeekView and MonthView are independent counters at
    ''' indices 13 to 17. No setter rolls one into another, so any daily or weekly reset or
    ''' carry-over has to be done by the caller.
    ''' </summary>
    Private _TotalView As Int32

    <DataAttribute(13)> _
    <EditAttribute(True, "总访问数", True)> _
    Public Property TotalView() As Integer Implements IMedia.TotalView
        Get
            Return _TotalView
        End Get
        Set(ByVal Value As Integer)
            _TotalView = Value
            Updated(13)
        End Set
    End Property


    Private _TodayView As Int32

    <DataAttribute(14)> _
    <EditAttribute(True, "今日访问数", True)> _
    Public Property TodayView() As Integer Implements IMedia.TodayView
        Get
            Return _TodayView
        End Get
        Set(ByVal Value As Integer)
            _TodayView = Value
            Updated(14)
        End Set
    End Property


    Private _YestodayView As Int32

    <DataAttribute(15)> _
    <EditAttribute(True, "昨日访问数", True)> _
    Public Property YestodayView() As Integer Implements IMedia.YestodayView
        Get
            Return _YestodayView
        End Get
        Set(ByVal Value As Integer)
            _YestodayView = Value
            Updated(15)
        End Set
    End Property


    Private _WeekView As Int32

    <DataAttribute(16)> _
    <EditAttribute(True, "本周访问数", True)> _
    Public Property WeekView() As Integer Implements IMedia.WeekView
        Get
            Return _WeekView
        End Get
        Set(ByVal Value As Integer)
            _WeekView = Value
            Updated(16)
        End Set
    End Property


    Private _MonthView As Int32

    <DataAttribute(17)> _
    <EditAttribute(True, "本月访问数", True)> _
    Public Property MonthView() As Integer Implements IMedia.MonthView
        Get
            Return _MonthView
        End Get
        Set(ByVal Value As Integer)
            _MonthView = Value
            Updated(17)
        End Set
    End Property


    ''' <summary>
    ''' LastView is not touched when a view counter changes; it keeps its value, DateTime.MinValue
    ''' by default, until assigned.
    ''' </summary>
    Private _LastView As DateTime

    <DataAttribute(18)> _
    <EditAttribute(True, "最后访问时间", True)> _
    Public Property LastView() As DateTime Implements IMedia.LastView
        Get
            Return _LastView
        End Get
        Set(ByVal Value As DateTime)
            _LastView = Value
            Updated(18)
        End Set
    End Property


    ''' <summary>
    ''' DigCount and PaiCount at indices 19 and 20 are separate tallies, and nothing here nets one
    ''' against the other.
    ''' </summary>
    Private _DigCount As Int32

    <DataAttribute(19)> _
    <EditAttribute(True, "顶总次数", True)> _
    Public Property DigCount() As Integer Implements IMedia.DigCount
        Get
            Return _DigCount
        End Get
        Set(ByVal Value As Integer)
            _DigCount = Value
            Updated(19)
        End Set
    End Property


    Private _PaiCount As Int32

    <DataAttribute(20)> _
    <EditAttribute(True, "踩总次数", True)> _
    Public Property PaiCount() As Integer Implements IMedia.PaiCount
        Get
            Return _PaiCount
        End Get
        Set(ByVal Value As Integer)
            _PaiCount = Value
            Updated(20)
        End Set
    End Property


    ''' <summary>
    ''' This CommentCount belongs to the media record and is a different field from the daily
    ''' CommentCount kept by DTCount.
    ''' </summary>
    Private _CommentCount As Int32

    <DataAttribute(21)> _
    <EditAttribute(True, "评论总数", True)> _
    Public Property CommentCount() As Integer Implements IMedia.CommentCount
        Get
            Return _CommentCount
        End Get
        Set(ByVal Value As Integer)
            _CommentCount = Value
            Updated(21)
        End Set
    End Property


    ''' <summary>
    ''' PackCount and ReferCount are plain counters at 22 and 23; the class sets no lower bound, so
    ''' values below zero are not blocked.
    ''' </summary>
    Private _PackCount As Int32

    <DataAttribute(22)> _
    <EditAttribute(True, "收藏总数", True)> _
    Public Property PackCount() As Integer Implements IMedia.PackCount
        Get
            Return _PackCount
        End Get
        Set(ByVal Value As Integer)
            _PackCount = Value
            Updated(22)
        End Set
    End Property


    Private _ReferCount As Int32

    <DataAttribute(23)> _
    <EditAttribute(True, "引用总数", True)> _
    Public Property ReferCount() As Integer Implements IMedia.ReferCount
        Get
            Return _ReferCount
        End Get
        Set(ByVal Value As Integer)
            _ReferCount = Value
            Updated(23)
        End Set
    End Property


    ''' <summary>
    ''' IsApproved, IsConverted, Download, IsBest and the other Boolean flags start as False until
    ''' set.
    ''' </summary>
    Private _IsApproved As Boolean

    <DataAttribute(24)> _
    <EditAttribute(True, "是否审核", True)> _
    Public Property IsApproved() As Boolean Implements IMedia.IsApproved
        Get
            Return _IsApproved
        End Get
        Set(ByVal Value As Boolean)
            _IsApproved = Value
            Updated(24)
        End Set
    End Property


    ''' <summary>
    ''' IsConverted at index 25 and the string Converted at index 35 are set independently, and
    ''' changing one leaves the other as it was.
    ''' </summary>
    Private _IsConverted As Boolean

    <DataAttribute(25)> _
    <EditAttribute(True, "是否转换", True)> _
    Public Property IsConverted() As Boolean Implements IMedia.IsConverted
        Get
            Return _IsConverted
        End Get
        Set(ByVal Value As Boolean)
            _IsConverted = Value
            Updated(25)
        End Set
    End Property


    ''' <summary>
    ''' UploadDate starts at DateTime.MinValue; the class does not fill it in on creation.
    ''' </summary>
    Private _UploadDate As DateTime

    <DataAttribute(26)> _
    <EditAttribute(True, "上传时间", True)> _
    Public Property UploadDate() As DateTime Implements IMedia.UploadDate
        Get
            Return _UploadDate
        End Get
        Set(ByVal Value As DateTime)
            _UploadDate = Value
            Updated(26)
        End Set
    End Property


    ''' <summary>
    ''' MediaType is a plain integer, and no set of allowed values is enforced here.
    ''' </summary>
    Private _MediaType As Int32

    <DataAttribute(27)> _
    <EditAttribute(True, "文件类型", True)> _
    Public Property MediaType() As Integer Implements IMedia.MediaType
        Get
            Return _MediaType
        End Get
        Set(ByVal Value As Integer)
            _MediaType = Value
            Updated(27)
        End Set
    End Property


    Private _Download As Boolean

    <DataAttribute(28)> _
    <EditAttribute(True, "是否允许下载", True)> _
    Public Property Download() As Boolean Implements IMedia.Download
        Get
            Return _Download
        End Get
        Set(ByVal Value As Boolean)
            _Download = Value
            Updated(28)
        End Set
    End Property


    ''' <summary>
    ''' IsBest at 29, UserBest at 31 and UserTop at 32 are separate flags; setting one neither
    ''' clears nor implies another.
    ''' </summary>
    Private _IsBest As Boolean

    <DataAttribute(29)> _
    <EditAttribute(True, "是否推荐", True)> _
    Public Property IsBest() As Boolean Implements IMedia.IsBest
        Get
            Return _IsBest
        End Get
        Set(ByVal Value As Boolean)
            _IsBest = Value
            Updated(29)
        End Set
    End Property


    ''' <summary>
    ''' Point at 30 and PointCount at 33 are stored separately and no average is kept, so adding to
    ''' Point does not bump PointCount.
    ''' </summary>
    Private _Point As Int32

    <DataAttribute(30)> _
    <EditAttribute(True, "总分数", True)> _
    Public Property Point() As Integer Implements IMedia.Point
        Get
            Return _Point
        End Get
        Set(ByVal Value As Integer)
            _Point = Value
            Updated(30)
        End Set
    End Property


    Private _UserBest As Boolean

    <DataAttribute(31)> _
    <EditAttribute(True, "用户推荐", True)> _
    Public Property UserBest() As Boolean Implements IMedia.UserBest
        Get
            Return _UserBest
        End Get
        Set(ByVal Value As Boolean)
            _UserBest = Value
            Updated(31)
        End Set
    End Property


    Private _UserTop As Boolean

    <DataAttribute(32)> _
    <EditAttribute(True, "用户置顶", True)> _
    Public Property UserTop() As Boolean Implements IMedia.UserTop
        Get
            Return _UserTop
        End Get
        Set(ByVal Value As Boolean)
            _UserTop = Value
            Updated(32)
        End Set
    End Property


    Private _PointCount As Int32

    <DataAttribute(33)> _
    <EditAttribute(True, "打分次数", True)> _
    Public Property PointCount() As Integer Implements IMedia.PointCount
        Get
            Return _PointCount
        End Get
        Set(ByVal Value As Integer)
            _PointCount = Value
            Updated(33)
        End Set
    End Property


    ''' <summary>
    ''' UpdateTime is not refreshed by the other setters; callers that change a record must set it
    ''' themselves if it should follow the change.
    ''' </summary>
    Private _UpdateTime As DateTime

    <DataAttribute(34)> _
    <EditAttribute(True, "修改时间", True)> _
    Public Property UpdateTime() As DateTime Implements IMedia.UpdateTime
        Get
            Return _UpdateTime
        End Get
        Set(ByVal Value As DateTime)
            _UpdateTime = Value
            Updated(34)
        End Set
    End Property


    ''' <summary>
    ''' Converted holds a free-form string, and this class defines no allowed states for it.
    ''' </summary>
    Private _Converted As String

    <DataAttribute(35)> _
    <EditAttribute(True, "转换状态", True)> _
    Public Property Converted() As String Implements IMedia.Converted
        Get
            Return _Converted
        End Get
        Set(ByVal Value As String)
            _Converted = Value
            Updated(35)
        End Set
    End Property


    ''' <summary>
    ''' IsHot and ImageBest take the last two indices, 36 and 37, which is why Columns is 38.
    ''' </summary>
    Private _IsHot As Boolean

    <DataAttribute(36)> _
    <EditAttribute(True, "是否设置为热点", True)> _
    Public Property IsHot() As Boolean Implements IMedia.IsHot
        Get
            Return _IsHot
        End Get
        Set(ByVal Value As Boolean)
            _IsHot = Value
            Updated(36)
        End Set
    End Property


    Private _ImageBest As Boolean

    <DataAttribute(37)> _
    <EditAttribute(True, "是否图荐", True)> _
    Public Property ImageBest() As Boolean Implements IMedia.ImageBest
        Get
            Return _ImageBest
        End Get
        Set(ByVal Value As Boolean)
            _ImageBest = Value
            Updated(37)
        End Set
    End Property
    ''' <summary>
    ''' Number shares DataAttribute index 0 with ID, and its setter never calls Updated, unlike
    ''' every other setter in this class.
    ''' </summary>
    Private _Number As Integer

    <DataAttribute(0)> _
    <EditAttribute(True, "序号", True)> _
    Public Property Number() As Integer Implements IMedia.Number
        Get
            Return _Number
        End Get
        Set(ByVal Value As Integer)
            _Number = Value
        End Set
    End Property

End Class
End Namespace
