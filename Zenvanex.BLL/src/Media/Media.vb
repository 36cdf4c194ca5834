' Holds one record of the DT_Media_List table and exposes its values through the IMedia interface,
' on top of the inherited Zenvanex.DAL.DataBase. Each property pairs a private backing field with
' a Data attribute that gives its column index and an Edit attribute that gives a label and a
' text-box editor. Every setter except Number's first stores the value and then calls the
' inherited Updated with that same column index. This lets the base class learn which of the 38
' columns changed, while TableName and Columns tell it which table and how many columns to work
' with. Getters only return the backing field and never call into the base class.
Namespace Media
''' <summary>
''' Overrides Columns and TableName from Zenvanex.DAL.DataBase and calls its Updated from the
''' setters. Because it implements IMedia, each public property here can also be reached through
''' that interface under the same name.
''' </summary>
Public Class Media
    Inherits Zenvanex.DAL.DataBase
    Implements IMedia

#Region " 属性定义 "

    ''' <summary>
    ''' V4.0 高清视频ID数据
    ''' </summary>
    ''' <value>V4.0 高清视频ID 数据</value>
    <ZenvaNex.ComponentModel.Edit(True, "V4.0 高清视频ID", True, ZenvaNex.ComponentModel.EditTagType.TextBox, False)>
    <Zenvanex.DAL.ComponentModel.Data(1, Zenvanex.DAL.ComponentModel.DataType.Normal)>
    Public Property ID2() As Guid Implements IMedia.ID2
        Get
            Return c_ID2
        End Get
        Set(ByVal value As Guid)
            ' The number passed to Updated below must match the first argument of this property's
            ' Data attribute, which is 1 here. Nothing in code links the two, so renumbering one
            ' without the other makes the base class receive a different column index from the one
            ' the attribute declares.
            c_ID2 = value
            ' Updated runs only after the field is assigned, so anything reading ID2 during that
            ' call already sees the new value.
            Updated(1)
        End Set
    End Property
    ''' <summary>
    ''' The field initializer gives each new instance its own random Guid. The assignment bypasses
    ''' the setter, so Updated(1) is not called for this starting value. Every other Guid field
    ''' starts at Guid.Empty instead.
    ''' </summary>
    Private c_ID2 As Guid = System.Guid.NewGuid
    ''' <summary>
    ''' Equals the highest column index passed to Updated plus one: ID reports 0 and ImageBest
    ''' reports 37, so 37 + 1 = 38. Keep this count in step with the indices if a mapped property is
    ''' added or removed.
    ''' </summary>
    Public Overrides ReadOnly Property Columns() As Integer
        Get
            ' A constant, not counted from the properties at run time, so it does not change when
            ' properties are added.
            Return 38
        End Get
    End Property
    ''' <summary>
    ''' Table name the base class works against. It is a constant, so every instance of this class
    ''' reports the same table.
    ''' </summary>
    Public Overrides ReadOnly Property TableName() As String
        Get
            Return "DT_Media_List"
        End Get
    End Property
    ''' <summary>
    ''' 高清视频ID数据
    ''' </summary>
    ''' <value>高清视频ID 数据</value>
    <Zenvanex.DAL.ComponentModel.Data(0, Zenvanex.DAL.ComponentModel.DataType.Identity)>
    <ZenvaNex.ComponentModel.Edit(True, "高清视频ID", True, ZenvaNex.ComponentModel.EditTagType.TextBox, False)>
    Public Property ID() As Integer Implements IMedia.ID
        Get
            ' Returns 0 until a value is assigned, because an Integer field starts at zero.
            Return c_ID
        End Get
        Set(ByVal value As Integer)
            ' ID is the only property whose Data attribute uses DataType.Identity. Its setter
            ' still reports index 0 like any other column, so assigning ID explicitly counts as a
            ' change.
            c_ID = value
            Updated(0)
        End Set
    End Property
    ''' <summary>
    ''' Backing field for ID, left at 0 on a new instance.
    ''' </summary>
    Private c_ID As Integer
    ''' <summary>
    ''' 用户名数据
    ''' </summary>
    ''' <value>用户名 数据</value>
    <ZenvaNex.ComponentModel.Edit(True, "用户名", True, ZenvaNex.ComponentModel.EditTagType.TextBox, False)>
    <Zenvanex.DAL.ComponentModel.Data(2, Zenvanex.DAL.ComponentModel.DataType.Normal)>
    Public Property UserName() As String Implements IMedia.UserName
        Get
            ' Returns Nothing rather than an empty string until a value is assigned, because
            ' String fields start as Nothing. Callers that call string methods on the result must
            ' allow for that.
            Return c_UserName
        End Get
        Set(ByVal value As String)
            ' The value is stored exactly as given, with no trimming, length limit or Nothing
            ' check, and Updated(2) is called even when the new value equals the old one.
            c_UserName = value
            Updated(2)
        End Set
    End Property
    Private c_UserName As String
    ''' <summary>
    ''' 频道ID数据
    ''' </summary>
    ''' <value>频道ID 数据</value>
    <Zenvanex.DAL.ComponentModel.Data(3, Zenvanex.DAL.ComponentModel.DataType.Normal)>
    <ZenvaNex.ComponentModel.Edit(True, "频道ID", True, ZenvaNex.ComponentModel.EditTagType.TextBox, False)>
    Public Property ChannelID() As Guid Implements IMedia.ChannelID
        Get
            ' Returns Guid.Empty until assigned. Unlike ID2, this Guid field has no initializer.
            Return c_ChannelID
        End Get
        Set(ByVal value As Guid)
            c_ChannelID = value
            ' Reports column 3 whether or not the Guid actually differs from the stored one.
            Updated(3)
        End Set
    End Property
    ''' <summary>
    ''' Starts as Guid.Empty, so a new record has no channel value until the setter is called.
    ''' </summary>
    Private c_ChannelID As Guid
    ''' <summary>
    ''' 专辑ID数据
    ''' </summary>
    ''' <value>专辑ID 数据</value>
    <Zenvanex.DAL.ComponentModel.Data(4, Zenvanex.DAL.ComponentModel.DataType.Normal)>
    <ZenvaNex.ComponentModel.Edit(True, "专辑ID", True, ZenvaNex.ComponentModel.EditTagType.TextBox, False)>
    Public Property AlbumID() As Guid Implements IMedia.AlbumID
        Get
            Return c_AlbumID
        End Get
        Set(ByVal value As Guid)
            c_AlbumID = value
            Updated(4)
        End Set
    End Property
    ''' <summary>
    ''' Starts as Guid.Empty, like ChannelID and ServerID.
    ''' </summary>
    Private c_AlbumID As Guid
    ''' <summary>
    ''' 文件服务器ID数据
    ''' </summary>
    ''' <value>文件服务器ID 数据</value>
    <ZenvaNex.ComponentModel.Edit(True, "文件服务器ID", True, ZenvaNex.ComponentModel.EditTagType.TextBox, False)>
    <Zenvanex.DAL.ComponentModel.Data(5, Zenvanex.DAL.ComponentModel.DataType.Normal)>
    Public Property ServerID() As Guid Implements IMedia.ServerID
        Get
            Return c_ServerID
        End Get
        Set(ByVal value As Guid)
            c_ServerID = value
            Updated(5)
        End Set
    End Property
    ''' <summary>
    ''' Starts as Guid.Empty, the same as the other Guid fields except ID2.
    ''' </summary>
    Private c_ServerID As Guid
    ''' <summary>
    ''' 视频名称数据
    ''' </summary>
    ''' <value>视频名称 数据</value>
    <ZenvaNex.ComponentModel.Edit(True, "视频名称", True, ZenvaNex.ComponentModel.EditTagType.TextBox, False)>
    <Zenvanex.DAL.ComponentModel.Data(6, Zenvanex.DAL.ComponentModel.DataType.Normal)>
    Public Property Name() As String Implements IMedia.Name
        Get
            Return c_Name
        End Get
        Set(ByVal value As String)
            ' Stored unchanged, so an empty string and Nothing stay distinct values.
            c_Name = value
            Updated(6)
        End Set
    End Property
    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Private c_Name As String
    ''' <summary>
    ''' 封面路径数据
    ''' </summary>
    ''' <value>封面路径 数据</value>
    <ZenvaNex.ComponentModel.Edit(True, "封面路径", True, ZenvaNex.ComponentModel.EditTagType.TextBox, False)>
    <Zenvanex.DAL.ComponentModel.Data(7, Zenvanex.DAL.ComponentModel.DataType.Normal)>
    Public Property ImageUrl() As String Implements IMedia.ImageUrl
        Get
            Return c_ImageUrl
        End Get
        Set(ByVal value As String)
            ' The value is stored as given, and no check is made that it forms a valid path.
            c_ImageUrl = value
            Updated(7)
        End Set
    End Property
    Private c_ImageUrl As String
    ''' <summary>
    ''' 视频标签数据
    ''' </summary>
    ''' <value>视频标签 数据</value>
    <Zenvanex.DAL.ComponentModel.Data(8, Zenvanex.DAL.ComponentModel.DataType.Normal)>
    <ZenvaNex.ComponentModel.Edit(True, "视频标签", True, ZenvaNex.ComponentModel.EditTagType.TextBox, False)>
    Public Property Tag() As String Implements IMedia.Tag
        Get
            Return c_Tag
        End Get
        Set(ByVal value As String)
            c_Tag = value
            ' Reports column 8. The whole tag string is one column, so any splitting into separate
            ' tags happens outside this class.
            Updated(8)
        End Set
    End Property
    Private c_Tag As String
    ''' <summary>
    ''' 视频简介数据
    ''' </summary>
    ''' <value>视频简介 数据</value>
    <ZenvaNex.ComponentModel.Edit(True, "视频简介", True, ZenvaNex.ComponentModel.EditTagType.TextBox, False)>
    <Zenvanex.DAL.ComponentModel.Data(9, Zenvanex.DAL.ComponentModel.DataType.Normal)>
    Public Property Detail() As String Implements IMedia.Detail
        Get
            Return c_Detail
        End Get
        Set(ByVal value As String)
            c_Detail = value
            ' Reports column 9. Like every String property here, the setter accepts any length.
            Updated(9)
        End Set
    End Property
    Private c_Detail As String
    ''' <summary>
    ''' 视频文件名数据
    ''' </summary>
    ''' <value>视频文件名 数据</value>
    <Zenvanex.DAL.ComponentModel.Data(10, Zenvanex.DAL.ComponentModel.DataType.Normal)>
    <ZenvaNex.ComponentModel.Edit(True, "视频文件名", True, ZenvaNex.ComponentModel.EditTagType.TextBox, False)>
    Public Property FileName() As String Implements IMedia.FileName
        Get
            Return c_FileName
        End Get
        Set(ByVal value As String)
            ' The file name and the extension are separate columns, 10 and 11, so setting one
            ' leaves the other unchanged.
            c_FileName = value
            Updated(10)
        End Set
    End Property
    Private c_FileName As String
    ''' <summary>
    ''' 视频文件后缀数据
    ''' </summary>
    ''' <value>视频文件后缀 数据</value>
    <ZenvaNex.ComponentModel.Edit(True, "视频文件后缀", True, ZenvaNex.ComponentModel.EditTagType.TextBox, False)>
    <Zenvanex.DAL.ComponentModel.Data(11, Zenvanex.DAL.ComponentModel.DataType.Normal)>
    Public Property FileExt() As String Implements IMedia.FileExt
        Get
            Return c_FileExt
        End Get
        Set(ByVal value As String)
            ' Stored exactly as given, so whether a leading dot is included depends on the caller.
            c_FileExt = value
            Updated(11)
        End Set
    End Property
    Private c_FileExt As String
    ''' <summary>
    ''' 视频文件大小数据
    ''' </summary>
    ''' <value>视频文件大小 数据</value>
    <ZenvaNex.ComponentModel.Edit(True, "视频文件大小", True, ZenvaNex.ComponentModel.EditTagType.TextBox, False)>
    <Zenvanex.DAL.ComponentModel.Data(12, Zenvanex.DAL.ComponentModel.DataType.Normal)>
    Public Property FileSize() As Date Implements IMedia.FileSize
        Get
            ' Returns a Date value, which is Date.MinValue until assigned.
            Return c_FileSize
        End Get
        Set(ByVal value As Date)
            ' Reports column 12 after storing the Date.
            c_FileSize = value
            Updated(12)
        End Set
    End Property
    Private c_FileSize As Date
    ''' <summary>
    ''' 总访问数数据
    ''' </summary>
    ''' <value>总访问数 数据</value>
    <Zenvanex.DAL.ComponentModel.Data(13, Zenvanex.DAL.ComponentModel.DataType.Normal)>
    <ZenvaNex.ComponentModel.Edit(True, "总访问数", True, ZenvaNex.ComponentModel.EditTagType.TextBox, False)>
    Public Property TotalView() As Integer Implements IMedia.TotalView
        Get
            Return c_TotalView
        End Get
        Set(ByVal value As Integer)
            ' Accepts any Integer, including negatives. No counter in this class changes by
            ' itself, so a caller must read the value, change it and assign it back for column 13
            ' to be reported.
            c_TotalView = value
            Updated(13)
        End Set
    End Property
    Private c_TotalView As Integer
    ''' <summary>
    ''' 今日访问数数据
    ''' </summary>
    ''' <value>今日访问数 数据</value>
    <Zenvanex.DAL.ComponentModel.Data(14, Zenvanex.DAL.ComponentModel.DataType.Normal)>
    <ZenvaNex.ComponentModel.Edit(True, "今日访问数", True, ZenvaNex.ComponentModel.EditTagType.TextBox, False)>
    Public Property TodayView() As Integer Implements IMedia.TodayView
        Get
            Return c_TodayView
        End Get
        Set(ByVal value As Integer)
            ' Reports column 14. This value and the yesterday, week, month and total counters are
            ' independent fields, so updating one does not change the others.
            c_TodayView = value
            Updated(14)
        End Set
    End Property
    Private c_TodayView As Integer
    ''' <summary>
    ''' 昨日访问数数据
    ''' </summary>
    ''' <value>昨日访问数 数据</value>
    <ZenvaNex.ComponentModel.Edit(True, "昨日访问数", True, ZenvaNex.ComponentModel.EditTagType.TextBox, False)>
    <Zenvanex.DAL.ComponentModel.Data(15, Zenvanex.DAL.ComponentModel.DataType.Normal)>
    Public Property YestodayView() As Integer Implements IMedia.YestodayView
        Get
            Return c_YestodayView
        End Get
        Set(ByVal value As Integer)
            ' Reports column 15, keeping the property name YestodayView as it stands.
            c_YestodayView = value
            Updated(15)
        End Set
    End Property
    Private c_YestodayView As Integer
    ''' <summary>
    ''' 本周访问数数据
    ''' </summary>
    ''' <value>本周访问数 数据</value>
    <Zenvanex.DAL.ComponentModel.Data(16, Zenvanex.DAL.ComponentModel.DataType.Normal)>
    <ZenvaNex.ComponentModel.Edit(True, "本周访问数", True, ZenvaNex.ComponentModel.EditTagType.TextBox, False)>
    Public Property WeekView() As Integer Implements IMedia.WeekView
        Get
            Return c_WeekView
        End Get
        Set(ByVal value As Integer)
            ' Reports column 16.
            c_WeekView = value
            Updated(16)
        End Set
    End Property
    Private c_WeekView As Integer
    ''' <summary>
    ''' 本月访问数数据
    ''' </summary>
    ''' <value>本月访问数 数据</value>
    <ZenvaNex.ComponentModel.Edit(True, "本月访问数", True, ZenvaNex.ComponentModel.EditTagType.TextBox, False)>
    <Zenvanex.DAL.ComponentModel.Data(17, Zenvanex.DAL.ComponentModel.DataType.Normal)>
    Public Property MonthView() As Integer Implements IMedia.MonthView
        Get
            Return c_MonthView
        End Get
        Set(ByVal value As Integer)
            ' Reports column 17.
            c_MonthView = value
            Updated(17)
        End Set
    End Property
    Private c_MonthView As Integer
    ''' <summary>
    ''' 最后访问时间数据
    ''' </summary>
    ''' <value>最后访问时间 数据</value>
    <Zenvanex.DAL.ComponentModel.Data(18, Zenvanex.DAL.ComponentModel.DataType.Normal)>
    <ZenvaNex.ComponentModel.Edit(True, "最后访问时间", True, ZenvaNex.ComponentModel.EditTagType.TextBox, False)>
    Public Property LastView() As Date Implements IMedia.LastView
        Get
            ' Returns Date.MinValue until assigned, because a Date field starts at that value.
            Return c_LastView
        End Get
        Set(ByVal value As Date)
            ' Stores the Date without checking it against UploadDate or UpdateTime.
            c_LastView = value
            Updated(18)
        End Set
    End Property
    Private c_LastView As Date
    ''' <summary>
    ''' 顶总次数数据
    ''' </summary>
    ''' <value>顶总次数 数据</value>
    <Zenvanex.DAL.ComponentModel.Data(19, Zenvanex.DAL.ComponentModel.DataType.Normal)>
    <ZenvaNex.ComponentModel.Edit(True, "顶总次数", True, ZenvaNex.ComponentModel.EditTagType.TextBox, False)>
    Public Property DigCount() As Integer Implements IMedia.DigCount
        Get
            Return c_DigCount
        End Get
        Set(ByVal value As Integer)
            c_DigCount = value
            ' Reports column 19. DigCount and PaiCount are separate counters, and neither setter
            ' touches the other.
            Updated(19)
        End Set
    End Property
    Private c_DigCount As Integer
    ''' <summary>
    ''' 踩总次数数据
    ''' </summary>
    ''' <value>踩总次数 数据</value>
    <Zenvanex.DAL.ComponentModel.Data(20, Zenvanex.DAL.ComponentModel.DataType.Normal)>
    <ZenvaNex.ComponentModel.Edit(True, "踩总次数", True, ZenvaNex.ComponentModel.EditTagType.TextBox, False)>
    Public Property PaiCount() As Integer Implements IMedia.PaiCount
        Get
            Return c_PaiCount
        End Get
        Set(ByVal value As Integer)
            c_PaiCount = value
            ' Reports column 20.
            Updated(20)
        End Set
    End Property
    Private c_PaiCount As Integer
    ''' <summary>
    ''' 评论总数数据
    ''' </summary>
    ''' <value>评论总数 数据</value>
    <Zenvanex.DAL.ComponentModel.Data(21, Zenvanex.DAL.ComponentModel.DataType.Normal)>
    <ZenvaNex.ComponentModel.Edit(True, "评论总数", True, ZenvaNex.ComponentModel.EditTagType.TextBox, False)>
    Public Property CommentCount() As Integer Implements IMedia.CommentCount
        Get
            Return c_CommentCount
        End Get
        Set(ByVal value As Integer)
            c_CommentCount = value
            ' Reports column 21.
            Updated(21)
        End Set
    End Property
    Private c_CommentCount As Integer
    ''' <summary>
    ''' 收藏总数数据
    ''' </summary>
    ''' <value>收藏总数 数据</value>
    <ZenvaNex.ComponentModel.Edit(True, "收藏总数", True, ZenvaNex.ComponentModel.EditTagType.TextBox, False)>
    <Zenvanex.DAL.ComponentModel.Data(22, Zenvanex.DAL.ComponentModel.DataType.Normal)>
    Public Property PackCount() As Integer Implements IMedia.PackCount
        Get
            Return c_PackCount
        End Get
        Set(ByVal value As Integer)
            c_PackCount = value
            ' Reports column 22.
            Updated(22)
        End Set
    End Property
    Private c_PackCount As Integer
    ''' <summary>
    ''' 引用总数数据
    ''' </summary>
    ''' <value>引用总数 数据</value>
    <Zenvanex.DAL.ComponentModel.Data(23, Zenvanex.DAL.ComponentModel.DataType.Normal)>
    <ZenvaNex.ComponentModel.Edit(True, "引用总数", True, ZenvaNex.ComponentModel.EditTagType.TextBox, False)>
    Public Property ReferCount() As Integer Implements IMedia.ReferCount
        Get
            Return c_ReferCount
        End Get
        Set(ByVal value As Integer)
            c_ReferCount = value
            ' Reports column 23.
            Updated(23)
        End Set
    End Property
    Private c_ReferCount As Integer
    ''' <summary>
    ''' 是否审核数据
    ''' </summary>
    ''' <value>是否审核 数据</value>
    <ZenvaNex.ComponentModel.Edit(True, "是否审核", True, ZenvaNex.ComponentModel.EditTagType.TextBox, False)>
    <Zenvanex.DAL.ComponentModel.Data(24, Zenvanex.DAL.ComponentModel.DataType.Normal)>
    Public Property IsApproved() As Boolean Implements IMedia.IsApproved
        Get
            Return c_IsApproved
        End Get
        Set(ByVal value As Boolean)
            ' Reports column 24. Boolean fields start as False, so a new record is unapproved
            ' until this setter runs.
            c_IsApproved = value
            Updated(24)
        End Set
    End Property
    Private c_IsApproved As Boolean
    ''' <summary>
    ''' 是否转换数据
    ''' </summary>
    ''' <value>是否转换 数据</value>
    <ZenvaNex.ComponentModel.Edit(True, "是否转换", True, ZenvaNex.ComponentModel.EditTagType.TextBox, False)>
    <Zenvanex.DAL.ComponentModel.Data(25, Zenvanex.DAL.ComponentModel.DataType.Normal)>
    Public Property IsConverted() As Boolean Implements IMedia.IsConverted
        Get
            Return c_IsConverted
        End Get
        Set(ByVal value As Boolean)
            ' Reports column 25. This Boolean is separate from the String Converted property at
            ' column 35, and setting either one leaves the other unchanged.
            c_IsConverted = value
            Updated(25)
        End Set
    End Property
    Private c_IsConverted As Boolean
    ''' <summary>
    ''' 上传时间数据
    ''' </summary>
    ''' <value>上传时间 数据</value>
    <ZenvaNex.ComponentModel.Edit(True, "上传时间", True, ZenvaNex.ComponentModel.EditTagType.TextBox, False)>
    <Zenvanex.DAL.ComponentModel.Data(26, Zenvanex.DAL.ComponentModel.DataType.Normal)>
    Public Property UploadDate() As Date Implements IMedia.UploadDate
        Get
            Return c_UploadDate
        End Get
        Set(ByVal value As Date)
            ' Reports column 26. The upload date is not filled in automatically and stays
            ' Date.MinValue until assigned.
            c_UploadDate = value
            Updated(26)
        End Set
    End Property
    Private c_UploadDate As Date
    ''' <summary>
    ''' 文件类型数据
    ''' </summary>
    ''' <value>文件类型 数据</value>
    <ZenvaNex.ComponentModel.Edit(True, "文件类型", True, ZenvaNex.ComponentModel.EditTagType.TextBox, False)>
    <Zenvanex.DAL.ComponentModel.Data(27, Zenvanex.DAL.ComponentModel.DataType.Normal)>
    Public Property MediaType() As Integer Implements IMedia.MediaType
        Get
            ' Returns 0 until assigned.
            Return c_MediaType
        End Get
        Set(ByVal value As Integer)
            ' Stores any Integer without checking its range, then reports column 27.
            c_MediaType = value
            Updated(27)
        End Set
    End Property
    Private c_MediaType As Integer
    ''' <summary>
    ''' 是否允许下载数据
    ''' </summary>
    ''' <value>是否允许下载 数据</value>
    <ZenvaNex.ComponentModel.Edit(True, "是否允许下载", True, ZenvaNex.ComponentModel.EditTagType.TextBox, False)>
    <Zenvanex.DAL.ComponentModel.Data(28, Zenvanex.DAL.ComponentModel.DataType.Normal)>
    Public Property Download() As Boolean Implements IMedia.Download
        Get
            Return c_Download
        End Get
        Set(ByVal value As Boolean)
            ' Reports column 28.
            c_Download = value
            Updated(28)
        End Set
    End Property
    Private c_Download As Boolean
    ''' <summary>
    ''' 是否推荐数据
    ''' </summary>
    ''' <value>是否推荐 数据</value>
    <ZenvaNex.ComponentModel.Edit(True, "是否推荐", True, ZenvaNex.ComponentModel.EditTagType.TextBox, False)>
    <Zenvanex.DAL.ComponentModel.Data(29, Zenvanex.DAL.ComponentModel.DataType.Normal)>
    Public Property IsBest() As Boolean Implements IMedia.IsBest
        Get
            Return c_IsBest
        End Get
        Set(ByVal value As Boolean)
            ' Reports column 29.
            c_IsBest = value
            Updated(29)
        End Set
    End Property
    Private c_IsBest As Boolean
    ''' <summary>
    ''' 总分数数据
    ''' </summary>
    ''' <value>总分数 数据</value>
    <Zenvanex.DAL.ComponentModel.Data(30, Zenvanex.DAL.ComponentModel.DataType.Normal)>
    <ZenvaNex.ComponentModel.Edit(True, "总分数", True, ZenvaNex.ComponentModel.EditTagType.TextBox, False)>
    Public Property Point() As Integer Implements IMedia.Point
        Get
            Return c_Point
        End Get
        Set(ByVal value As Integer)
            ' Reports column 30. Point and PointCount, at column 33, are stored separately, and
            ' nothing here derives one from the other.
            c_Point = value
            Updated(30)
        End Set
    End Property
    Private c_Point As Integer
    ''' <summary>
    ''' 用户推荐数据
    ''' </summary>
    ''' <value>用户推荐 数据</value>
    <Zenvanex.DAL.ComponentModel.Data(31, Zenvanex.DAL.ComponentModel.DataType.Normal)>
    <ZenvaNex.ComponentModel.Edit(True, "用户推荐", True, ZenvaNex.ComponentModel.EditTagType.TextBox, False)>
    Public Property UserBest() As Boolean Implements IMedia.UserBest
        Get
            Return c_UserBest
        End Get
        Set(ByVal value As Boolean)
            ' Reports column 31.
            c_UserBest = value
            Updated(31)
        End Set
    End Property
    Private c_UserBest As Boolean
    ''' <summary>
    ''' 用户置顶数据
    ''' </summary>
    ''' <value>用户置顶 数据</value>
    <ZenvaNex.ComponentModel.Edit(True, "用户置顶", True, ZenvaNex.ComponentModel.EditTagType.TextBox, False)>
    <Zenvanex.DAL.ComponentModel.Data(32, Zenvanex.DAL.ComponentModel.DataType.Normal)>
    Public Property UserTop() As Boolean Implements IMedia.UserTop
        Get
            Return c_UserTop
        End Get
        Set(ByVal value As Boolean)
            ' Reports column 32.
            c_UserTop = value
            Updated(32)
        End Set
    End Property
    Private c_UserTop As Boolean
    ''' <summary>
    ''' 打分次数数据
    ''' </summary>
    ''' <value>打分次数 数据</value>
    <ZenvaNex.ComponentModel.Edit(True, "打分次数", True, ZenvaNex.ComponentModel.EditTagType.TextBox, False)>
    <Zenvanex.DAL.ComponentModel.Data(33, Zenvanex.DAL.ComponentModel.DataType.Normal)>
    Public Property PointCount() As Integer Implements IMedia.PointCount
        Get
            Return c_PointCount
        End Get
        Set(ByVal value As Integer)
            ' Reports column 33.
            c_PointCount = value
            Updated(33)
        End Set
    End Property
    Private c_PointCount As Integer
    ''' <summary>
    ''' 修改时间数据
    ''' </summary>
    ''' <value>修改时间 数据</value>
    <Zenvanex.DAL.ComponentModel.Data(34, Zenvanex.DAL.ComponentModel.DataType.Normal)>
    <ZenvaNex.ComponentModel.Edit(True, "修改时间", True, ZenvaNex.ComponentModel.EditTagType.TextBox, False)>
    Public Property UpdateTime() As Date Implements IMedia.UpdateTime
        Get
            Return c_UpdateTime
        End Get
        Set(ByVal value As Date)
            ' Reports column 34. This field is not refreshed by the other setters, so a caller
            ' that wants it current must assign it explicitly.
            c_UpdateTime = value
            Updated(34)
        End Set
    End Property
    Private c_UpdateTime As Date
    ''' <summary>
    ''' 转换状态数据
    ''' </summary>
    ''' <value>转换状态 数据</value>
    <ZenvaNex.ComponentModel.Edit(True, "转换状态", True, ZenvaNex.ComponentModel.EditTagType.TextBox, False)>
    <Zenvanex.DAL.ComponentModel.Data(35, Zenvanex.DAL.ComponentModel.DataType.Normal)>
    Public Property Converted() As String Implements IMedia.Converted
        Get
            Return c_Converted
        End Get
        Set(ByVal value As String)
            ' Reports column 35. This string is kept apart from the IsConverted flag.
            c_Converted = value
            Updated(35)
        End Set
    End Property
    Private c_Converted As String
    ''' <summary>
    ''' 是否设置为热点数据
    ''' </summary>
    ''' <value>是否设置为热点 数据</value>
    <Zenvanex.DAL.ComponentModel.Data(36, Zenvanex.DAL.ComponentModel.DataType.Normal)>
    <ZenvaNex.ComponentModel.Edit(True, "是否设置为热点", True, ZenvaNex.ComponentModel.EditTagType.TextBox, False)>
    Public Property IsHot() As Boolean Implements IMedia.IsHot
        Get
            Return c_IsHot
        End Get
        Set(ByVal value As Boolean)
            ' Reports column 36.
            c_IsHot = value
            Updated(36)
        End Set
    End Property
    Private c_IsHot As Boolean
    ''' <summary>
    ''' 是否图荐数据
    ''' </summary>
    ''' <value>是否图荐 数据</value>
    <ZenvaNex.ComponentModel.Edit(True, "是否图荐", True, ZenvaNex.ComponentModel.EditTagType.TextBox, False)>
    <Zenvanex.DAL.ComponentModel.Data(37, Zenvanex.DAL.ComponentModel.DataType.Normal)>
    Public Property ImageBest() As Boolean Implements IMedia.ImageBest
        Get
            Return c_ImageBest
        End Get
        Set(ByVal value As Boolean)
            ' Reports column 37, the highest index, which is why Columns returns 38.
            c_ImageBest = value
            Updated(37)
        End Set
    End Property
    Private c_ImageBest As Boolean
    ''' <summary>
    '''序号
    ''' </summary>
    ''' <value>序号 数据</value>
    <ZenvaNex.ComponentModel.Edit(True, "序号", True, ZenvaNex.ComponentModel.EditTagType.TextBox, False)>
    <Zenvanex.DAL.ComponentModel.Data(0, Zenvanex.DAL.ComponentModel.DataType.Normal)>
    Public Property Number() As Integer Implements IMedia.Number
        Get
            ' Returns 0 until assigned.
            Return c_Number
        End Get
        Set(ByVal value As Integer)
            ' Unlike every other setter, this one does not call Updated, so changing Number
            ' reports no column to the base class. Its Data attribute reuses index 0, the same
            ' index that ID declares.
            c_Number = value
        End Set
    End Property
    ''' <summary>
    ''' Backing field for Number. It is not included in the 38 indices counted by Columns.
    ''' </summary>
    Private c_Number As Integer

#End Region

End Class
End Namespace
