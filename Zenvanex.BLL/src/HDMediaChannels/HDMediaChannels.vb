' Data model of one HD media channel row in DT_HDMedia_Channels. Each property carries a Data
' attribute, with its column index and kind, and an Edit attribute with label metadata. Every
' setter calls Updated with that same index, so the record remembers which fields changed.
' Logs.Write reads these marks through UpdatedFields(index), listing only the changed fields in
' update logs and the key field in every log.
Imports Zenvanex.DAL
Imports Zenvanex.DAL.ComponentModel
Imports ZenvaNex.ComponentModel
Imports System.Web
Imports Zenvanex.BLL.Log
Imports Zenvanex.AuthUtility
Imports Zenvanex.BLL.MediaChannels

Namespace HDMediaChannels
    Public Class HDMediaChannels
        Inherits DataBase
        Implements IMediaChannels

#Region "模型属性"
        ''' <summary>
        ''' Each instance gets a new Guid, so a record made by the provider already has a distinct
        ''' key before it is inserted. The ID setter replaces it.
        ''' </summary>
        Private _ID As Guid = Guid.NewGuid

        ''' <summary>
        ''' This is the only property marked DataType.Key, so Logs.Write includes it in every add,
        ''' update and delete message.
        ''' </summary>
        <Data(0, DataType.Key)> _
        <[Edit](True, "频道ID", True, EditTagType.Text, False)> _
        Public Property ID() As Guid Implements IMediaChannels.ID
            Get
                Return _ID
            End Get
            Set(ByVal value As Guid)
                _ID = value
                ' The number passed to Updated must equal the index in the Data attribute above. A
                ' mismatch would mark the wrong column and make update logs list the wrong field.
                Updated(0)
            End Set
        End Property

        ''' <summary>
        ''' Unlike ID, AdID gets no fresh Guid when the record is built.
        ''' </summary>
        Private _AdID As Guid = New Guid
        <Data(1, DataType.Data)> _
        <[Edit](True, "广告ID", True, EditTagType.Text, False)> _
        Public Property AdID() As Guid Implements IMediaChannels.AdID
            Get
                Return _AdID
            End Get
            Set(ByVal value As Guid)
                _AdID = value
                Updated(1)
            End Set
        End Property

        Private _Detail As String
        <Data(2, DataType.Data)> _
        <[Edit](True, "频道简介", True, EditTagType.Text, False)> _
        Public Property Detail() As String Implements IMediaChannels.Detail
            Get
                Return _Detail
            End Get
            Set(ByVal value As String)
                _Detail = value
                Updated(2)
            End Set
        End Property

        ''' <summary>
        ''' HDMediaChannelsService.UpdateFileCountByID raises this by one per call, and
        ''' FileCountHDChannels sorts on it.
        ''' </summary>
        Private _FileCount As Integer
        <Data(3, DataType.Data)> _
        <[Edit](True, "文件总数", True, EditTagType.Text, False)> _
        Public Property FileCount() As Integer Implements IMediaChannels.FileCount
            Get
                Return _FileCount
            End Get
            Set(ByVal value As Integer)
                _FileCount = value
                Updated(3)
            End Set
        End Property

        ''' <summary>
        ''' HDMediaChannelsService.GetImgUrl returns this value after looking up a channel by ID.
        ''' </summary>
        Private _ImageUrl As String
        <Data(4, DataType.Data)> _
        <[Edit](True, "封面路径", True, EditTagType.Text, False)> _
        Public Property ImageUrl() As String Implements IMediaChannels.ImageUrl
            Get
                Return _ImageUrl
            End Get
            Set(ByVal value As String)
                _ImageUrl = value
                Updated(4)
            End Set
        End Property

        Private _IsBest As Boolean
        <Data(5, DataType.Data)> _
        <[Edit](True, "是否推荐", True, EditTagType.Text, False)> _
        Public Property IsBest() As Boolean Implements IMediaChannels.IsBest
            Get
                Return _IsBest
            End Get
            Set(ByVal value As Boolean)
                _IsBest = value
                Updated(5)
            End Set
        End Property

        Private _IsHide As Boolean
        ''' <summary>
        ''' The order of the attributes makes no difference: IsHide lists Edit before Data and still
        ''' maps to index 6.
        ''' </summary>
        <[Edit](True, "是否隐藏", True, EditTagType.Text, False)> _
        <Data(6, DataType.Data)> _
        Public Property IsHide() As Boolean Implements IMediaChannels.IsHide
            Get
                Return _IsHide
            End Get
            Set(ByVal value As Boolean)
                _IsHide = value
                Updated(6)
            End Set
        End Property

        ''' <summary>
        ''' UpdateFileCountByID sets this to the current time on each file added.
        ''' </summary>
        Private _LastUpdate As Date
        <Data(7, DataType.Data)> _
        <[Edit](True, "最后访问时间", True, EditTagType.Text, False)> _
        Public Property LastUpdate() As Date Implements IMediaChannels.LastUpdate
            Get
                Return _LastUpdate
            End Get
            Set(ByVal value As Date)
                _LastUpdate = value
                Updated(7)
            End Set
        End Property

        ''' <summary>
        ''' HDMediaChannelsService.ExistByName checks this for an exact match across all channels.
        ''' </summary>
        Private _Name As String
        <[Edit](True, "频道名称", True, EditTagType.Text, False)> _
        <Data(8, DataType.Data)> _
        Public Property Name() As String Implements IMediaChannels.Name
            Get
                Return _Name
            End Get
            Set(ByVal value As String)
                _Name = value
                Updated(8)
            End Set
        End Property

        ''' <summary>
        ''' Raised with FileCount on each added file and sorted on by NewHDChannels. Nothing in this
        ''' class resets it.
        ''' </summary>
        Private _NewCount As Integer
        <Data(9, DataType.Data)> _
        <[Edit](True, "新的文件数", True, EditTagType.Text, False)> _
        Public Property NewCount() As Integer Implements IMediaChannels.NewCount
            Get
                Return _NewCount
            End Get
            Set(ByVal value As Integer)
                _NewCount = value
                Updated(9)
            End Set
        End Property

        Private _Number As Integer
        <[Edit](True, "排序编号", True, EditTagType.Text, False)> _
        <Data(10, DataType.Data)> _
        Public Property Number() As Integer Implements IMediaChannels.Number
            Get
                Return _Number
            End Get
            Set(ByVal value As Integer)
                _Number = value
                Updated(10)
            End Set
        End Property

        Private _ParentID As Guid
        <Data(11, DataType.Data)> _
        <[Edit](True, "父分类", True, EditTagType.Text, False)> _
        Public Property ParentID() As Guid Implements IMediaChannels.ParentID
            Get
                Return _ParentID
            End Get
            Set(ByVal value As Guid)
                _ParentID = value
                Updated(11)
            End Set
        End Property

        ''' <summary>
        ''' GetChannelTop selects only rows where this column equals 1.
        ''' </summary>
        Private _ShowHome As Boolean
        <Data(12, DataType.Data)> _
        <[Edit](True, "是否显示到主页", True, EditTagType.Text, False)> _
        Public Property ShowHome() As Boolean Implements IMediaChannels.ShowHome
            Get
                Return _ShowHome
            End Get
            Set(ByVal value As Boolean)
                _ShowHome = value
                Updated(12)
            End Set
        End Property

        Private _Tag As String
        <[Edit](True, "频道标签", True, EditTagType.Text, False)> _
        <Data(13, DataType.Data)> _
        Public Property Tag() As String Implements IMediaChannels.Tag
            Get
                Return _Tag
            End Get
            Set(ByVal value As String)
                _Tag = value
                Updated(13)
            End Set
        End Property

        ''' <summary>
        ''' 14 is the number of indexed properties, 0 through 13. A new property needs index 14, its
        ''' own Updated(14) call, and a return value of 15 here.
        ''' </summary>
        Public Overrides ReadOnly Property Columns() As Integer
            Get
                Return 14
            End Get
        End Property

        ''' <summary>
        ''' Batch log messages show this table name next to their where condition.
        ''' </summary>
        Public Overrides ReadOnly Property TableName() As String
            Get
                Return "DT_HDMedia_Channels"
            End Get
        End Property

#End Region
    End Class

End Namespace
