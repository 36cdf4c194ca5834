' Holds one row of the DT_Media_Albums table as a DataBase record implementing IMediaAlbums. Each
' property keeps its value in a private field, and its setter calls Updated with the same ordinal,
' 0 to 17, that its DataAttribute declares. Columns reports 18, one for each ordinal. Only ID is
' marked NonCommon; the rest are Common. The counters are moved by MediaAlbumsService: TotalView
' by UpdateTotalViewByID, and the day, week and month counts, FileCount, NewCount and LastUpdate
' by UpdateFileCountByID.
Imports Zenvanex.DAL

Namespace MediaAlbums
    Public Class MediaAlbums
        Inherits DataBase
        Implements IMediaAlbums

#Region "XProperty"
        ''' <summary>
        ''' Field order here differs from the ordinal order in the DataAttribute values below. The
        ''' ordinal, not the field position, is what each setter passes to Updated.
        ''' </summary>
        Private _ID As Guid
        Private _ChannelID As Guid
        Private _UserName As String
        Private _Name As String
        Private _ImageUrl As String
        Private _Tag As String
        Private _Detail As String
        Private _TotalView As Integer
        Private _TodayUpdate As Integer
        Private _YestodayUpdate As Integer
        Private _WeekUpdate As Integer
        Private _MonthUpdate As Integer
        Private _CreateDate As DateTime
        Private _LastUpdate As DateTime
        Private _FileCount As Integer
        Private _NewCount As Integer
        Private _IsApproved As Boolean
        Private _IsBest As Boolean


#End Region


#Region "Propertie(Infos)"
        ''' <summary>
        ''' ID takes ordinal 0 and is the only NonCommon property. The constructor fills _ID with a
        ''' new Guid, and lookups such as GetImgUrl overwrite it through this setter before
        ''' selecting by it.
        ''' </summary>
        <Zenvanex.DAL.ComponentModel.DataAttribute(0, Zenvanex.DAL.ComponentModel.DataType.NonCommon)> _
        <ComponentModel.EditAttribute(True, "专辑ID", True, ComponentModel.EditTagType.Text, False)> _
        Property ID() As Guid Implements IMediaAlbums.ID
            Get
                Return _ID
            End Get
            Set(ByVal value As Guid)
                _ID = value
                ' The argument matches the DataAttribute index above, as in every setter here;
                ' keep the two equal when editing.
                Updated(0)
            End Set
        End Property
        ''' <summary>
        ''' From ChannelID on, ordinals 1 to 17 follow the alphabetical order of the property names,
        ''' from CreateDate at 2 to YestodayUpdate at 17. A new property appended after them would
        ''' take 18.
        ''' </summary>
        <Zenvanex.DAL.ComponentModel.DataAttribute(1, Zenvanex.DAL.ComponentModel.DataType.Common)> _
        <ComponentModel.EditAttribute(True, "频道ID", True, ComponentModel.EditTagType.Text, False)> _
        Property ChannelID() As Guid Implements IMediaAlbums.ChannelID
            Get
                Return _ChannelID
            End Get
            Set(ByVal value As Guid)
                _ChannelID = value
                Updated(1)
            End Set
        End Property

        ''' <summary>
        ''' The constructor sets the creation time without going through this setter, so Updated(2)
        ''' runs only when code assigns CreateDate later.
        ''' </summary>
        <Zenvanex.DAL.ComponentModel.DataAttribute(2, Zenvanex.DAL.ComponentModel.DataType.Common)> _
        <ComponentModel.EditAttribute(True, "创建时间", True, ComponentModel.EditTagType.Text, False)> _
        Property CreateDate() As Date Implements IMediaAlbums.CreateDate
            Get
                Return _CreateDate
            End Get
            Set(ByVal value As Date)
                _CreateDate = value
                Updated(2)
            End Set
        End Property
        <Zenvanex.DAL.ComponentModel.DataAttribute(3, Zenvanex.DAL.ComponentModel.DataType.Common)> _
        <ComponentModel.EditAttribute(True, "简介", True, ComponentModel.EditTagType.Text, False)> _
        Property Detail() As String Implements IMediaAlbums.Detail
            Get
                Return _Detail
            End Get
            Set(ByVal value As String)
                _Detail = value
                Updated(3)
            End Set
        End Property
        ''' <summary>
        ''' Raised by one, together with NewCount, in MediaAlbumsService.UpdateFileCountByID.
        ''' </summary>
        <Zenvanex.DAL.ComponentModel.DataAttribute(4, Zenvanex.DAL.ComponentModel.DataType.Common)> _
        <ComponentModel.EditAttribute(True, "总文件数", True, ComponentModel.EditTagType.Text, False)> _
        Property FileCount() As Integer Implements IMediaAlbums.FileCount
            Get
                Return _FileCount
            End Get
            Set(ByVal value As Integer)
                _FileCount = value
                Updated(4)
            End Set
        End Property
        ''' <summary>
        ''' Read back by MediaAlbumsService.GetImgUrl after the record is loaded by ID.
        ''' </summary>
        <Zenvanex.DAL.ComponentModel.DataAttribute(5, Zenvanex.DAL.ComponentModel.DataType.Common)> _
             <ComponentModel.EditAttribute(True, "图片路径", True, ComponentModel.EditTagType.Text, False)> _
        Property ImageUrl() As String Implements IMediaAlbums.ImageUrl
            Get
                Return _ImageUrl
            End Get
            Set(ByVal value As String)
                _ImageUrl = value
                Updated(5)
            End Set
        End Property

        ''' <summary>
        ''' Written by MediaAlbumsService.AuthentUser, which finds an album by Name and stores the
        ''' given flag here.
        ''' </summary>
        <Zenvanex.DAL.ComponentModel.DataAttribute(6, Zenvanex.DAL.ComponentModel.DataType.Common)> _
        <ComponentModel.EditAttribute(True, "是否审核", True, ComponentModel.EditTagType.Text, False)> _
        Property IsApproved() As Boolean Implements IMediaAlbums.IsApproved
            Get
                Return _IsApproved
            End Get
            Set(ByVal value As Boolean)
                _IsApproved = value
                Updated(6)
            End Set
        End Property
        ''' <summary>
        ''' Written the same way by IsBestAlbums.
        ''' </summary>
        <Zenvanex.DAL.ComponentModel.DataAttribute(7, Zenvanex.DAL.ComponentModel.DataType.Common)> _
        <ComponentModel.EditAttribute(True, "是否推荐", True, ComponentModel.EditTagType.Text, False)> _
        Property IsBest() As Boolean Implements IMediaAlbums.IsBest
            Get
                Return _IsBest
            End Get
            Set(ByVal value As Boolean)
                _IsBest = value
                Updated(7)
            End Set
        End Property
        ''' <summary>
        ''' Stamped with the current time at the end of UpdateFileCountByID. Before that, its old
        ''' value decides whether the day, week and month counters continue or restart.
        ''' </summary>
        <Zenvanex.DAL.ComponentModel.DataAttribute(8, Zenvanex.DAL.ComponentModel.DataType.Common)> _
        <ComponentModel.EditAttribute(True, "最后访问时间", True, ComponentModel.EditTagType.Text, False)> _
        Property LastUpdate() As Date Implements IMediaAlbums.LastUpdate
            Get
                Return _LastUpdate
            End Get
            Set(ByVal value As Date)
                _LastUpdate = value
                Updated(8)
            End Set
        End Property

        ''' <summary>
        ''' Counts UpdateFileCountByID calls within one calendar month. It restarts at 1 when the
        ''' month or the year of LastUpdate differs from now, and MonthAlbums sorts by it, highest
        ''' first.
        ''' </summary>
        <Zenvanex.DAL.ComponentModel.DataAttribute(9, Zenvanex.DAL.ComponentModel.DataType.Common)> _
        <ComponentModel.EditAttribute(True, "本月访问量", True, ComponentModel.EditTagType.Text, False)> _
        Property MonthUpdate() As Integer Implements IMediaAlbums.MonthUpdate
            Get
                Return _MonthUpdate
            End Get
            Set(ByVal value As Integer)
                _MonthUpdate = value
                Updated(9)
            End Set
        End Property

        ''' <summary>
        ''' ExistByName tests Name together with ChannelID. AuthentUser and IsBestAlbums select on
        ''' Name alone, and getAlbumsByUserName matches it with Contains.
        ''' </summary>
        <Zenvanex.DAL.ComponentModel.DataAttribute(10, Zenvanex.DAL.ComponentModel.DataType.Common)> _
             <ComponentModel.EditAttribute(True, "专辑名称", True, ComponentModel.EditTagType.Text, False)> _
        Property Name() As String Implements IMediaAlbums.Name
            Get
                Return _Name
            End Get
            Set(ByVal value As String)
                _Name = value
                Updated(10)
            End Set
        End Property
        <Zenvanex.DAL.ComponentModel.DataAttribute(11, Zenvanex.DAL.ComponentModel.DataType.Common)> _
        <ComponentModel.EditAttribute(True, "新文件数", True, ComponentModel.EditTagType.Text, False)> _
        Property NewCount() As Integer Implements IMediaAlbums.NewCount
            Get
                Return _NewCount
            End Get
            Set(ByVal value As Integer)
                _NewCount = value
                Updated(11)
            End Set
        End Property
        <Zenvanex.DAL.ComponentModel.DataAttribute(12, Zenvanex.DAL.ComponentModel.DataType.Common)> _
             <ComponentModel.EditAttribute(True, "专辑标签", True, ComponentModel.EditTagType.Text, False)> _
        Property Tag() As String Implements IMediaAlbums.Tag
            Get
                Return _Tag
            End Get
            Set(ByVal value As String)
                _Tag = value
                Updated(12)
            End Set
        End Property

        ''' <summary>
        ''' Counter for the current date. When the previous update was on the day before,
        ''' UpdateFileCountByID copies it into YestodayUpdate and sets it to 1.
        ''' </summary>
        <Zenvanex.DAL.ComponentModel.DataAttribute(13, Zenvanex.DAL.ComponentModel.DataType.Common)> _
        <ComponentModel.EditAttribute(True, "今日访问量", True, ComponentModel.EditTagType.Text, False)> _
        Property TodayUpdate() As Integer Implements IMediaAlbums.TodayUpdate
            Get
                Return _TodayUpdate
            End Get
            Set(ByVal value As Integer)
                _TodayUpdate = value
                Updated(13)
            End Set
        End Property
        ''' <summary>
        ''' Raised by UpdateTotalViewByID and used as the sort key of TotAlbums.
        ''' </summary>
        <Zenvanex.DAL.ComponentModel.DataAttribute(14, Zenvanex.DAL.ComponentModel.DataType.Common)> _
        <ComponentModel.EditAttribute(True, "总访问数", True, ComponentModel.EditTagType.Text, False)> _
        Property TotalView() As Integer Implements IMediaAlbums.TotalView
            Get
                Return _TotalView
            End Get
            Set(ByVal value As Integer)
                _TotalView = value
                Updated(14)
            End Set
        End Property
        ''' <summary>
        ''' Read by MediaAlbumsService.CreateInstance to update that user's album count after an
        ''' insert.
        ''' </summary>
        <Zenvanex.DAL.ComponentModel.DataAttribute(15, Zenvanex.DAL.ComponentModel.DataType.Common)> _
             <ComponentModel.EditAttribute(True, "用户名称", True, ComponentModel.EditTagType.Text, False)> _
        Property UserName() As String Implements IMediaAlbums.UserName
            Get
                Return _UserName
            End Get
            Set(ByVal value As String)
                _UserName = value
                Updated(15)
            End Set
        End Property
        ''' <summary>
        ''' Rises while LastUpdate falls in the Monday-based week of now, and otherwise restarts at
        ''' 1. WeekAlbums sorts on it.
        ''' </summary>
        <Zenvanex.DAL.ComponentModel.DataAttribute(16, Zenvanex.DAL.ComponentModel.DataType.Common)> _
        <ComponentModel.EditAttribute(True, "本周访问量", True, ComponentModel.EditTagType.Text, False)> _
        Property WeekUpdate() As Integer Implements IMediaAlbums.WeekUpdate
            Get
                Return _WeekUpdate
            End Get
            Set(ByVal value As Integer)
                _WeekUpdate = value
                Updated(16)
            End Set
        End Property

        ''' <summary>
        ''' Holds the previous date's TodayUpdate when two updates are one day apart, and 0 after a
        ''' longer gap.
        ''' </summary>
        <Zenvanex.DAL.ComponentModel.DataAttribute(17, Zenvanex.DAL.ComponentModel.DataType.Common)> _
             <ComponentModel.EditAttribute(True, "昨日访问量", True, ComponentModel.EditTagType.Text, False)> _
        Property YestodayUpdate() As Integer Implements IMediaAlbums.YestodayUpdate
            Get
                Return _YestodayUpdate
            End Get
            Set(ByVal value As Integer)
                _YestodayUpdate = value
                Updated(17)
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Assigns the new Guid and the creation time straight to the fields, so no Updated call is
        ''' made for ordinals 0 and 2 here.
        ''' </summary>
        Public Sub New()
            _ID = Guid.NewGuid
            _CreateDate = DateTime.Now
        End Sub

#Region "Methods"
        ''' <summary>
        ''' Must equal the number of DataAttribute ordinals: 0 to 17 gives 18. Raise it when adding
        ''' a property.
        ''' </summary>
        Public Overrides ReadOnly Property Columns() As Integer
            Get
                Return 18
            End Get
        End Property

        ''' <summary>
        ''' Name of the table that holds these rows.
        ''' </summary>
        Public Overrides ReadOnly Property TableName() As String
            Get
                Return "DT_Media_Albums"
            End Get
        End Property
#End Region

    End Class
End Namespace
