Imports Zenvanex.DAL

Namespace MediaChannels
    ''' <summary>
    ''' Row object for DT_Media_Channels. After ID, the DataAttribute indices follow the property
    ''' names alphabetically, 1 AdID to 13 Tag, and each setter passes its own index to Updated.
    ''' </summary>
    Public Class MediaChannels
        Inherits DataBase
        Implements IMediaChannels

#Region "XProperty"

        ''' <summary>
        ''' Holds one row of DT_Media_Channels as typed properties for the DataBase layer to read
        ''' and write. Each property pairs a private backing field with a DataAttribute index and an
        ''' EditAttribute carrying a Chinese caption, and its setter stores the value and then calls
        ''' Updated with that same index. The backing fields are declared in a different order from
        ''' the indices, so the column mapping comes from the attributes, not from field order.
        ''' Columns and TableName give the base class its column count and table name, and the
        ''' constructor gives each new object its own ID.
        ''' </summary>
        Private _ID As Guid
        ''' <summary>
        ''' String fields start as Nothing, not as an empty string, until their setters run.
        ''' </summary>
        Private _Name As String
        Private _ImageUrl As String
        Private _Tag As String
        Private _Detail As String
        ''' <summary>
        ''' Int32 is the same type as Integer; the caption marks it as the channel's sort number,
        ''' and it starts at 0 on a new object.
        ''' </summary>
        Private _Number As Int32
        ''' <summary>
        ''' Both counts start at 0 on a new object, and as Integer they hold at most 2,147,483,647.
        ''' </summary>
        Private _FileCount As Integer
        Private _NewCount As Integer
        ''' <summary>
        ''' Starts as Guid.Empty, as _ParentID does; only _ID is given a value by the constructor.
        ''' </summary>
        Private _AdID As Guid
        ''' <summary>
        ''' Starts at Date.MinValue, midnight on 1 January of year 1, so a channel whose LastUpdate
        ''' was never set compares earlier than any real date.
        ''' </summary>
        Private _LastUpdate As DateTime
        ''' <summary>
        ''' These Boolean flags, together with _IsBest, all start False on a new object.
        ''' </summary>
        Private _ShowHome As Boolean
        Private _IsHide As Boolean
        Private _ParentID As Guid
        Private _IsBest As Boolean
#End Region

#Region "Propertie(Infos)"
        ''' <summary>
        ''' ID is index 0 and the only NonCommon column.
        ''' </summary>
        <Zenvanex.DAL.ComponentModel.DataAttribute(0, Zenvanex.DAL.ComponentModel.DataType.NonCommon)> _
        <ComponentModel.EditAttribute(True, "频道ID", True, ComponentModel.EditTagType.Text, False)> _
        Property ID() As Guid Implements IMediaChannels.ID
            Get
                Return _ID
            End Get
            Set(ByVal value As Guid)
                ' Storing the field before calling Updated means anything Updated reads back
                ' already sees the new value; every setter in the class keeps this order.
                _ID = value
                ' Although ID is the one NonCommon column, its setter calls Updated the same way
                ' the Common ones do, so assigning ID for a lookup goes through this call too.
                Updated(0)
            End Set
        End Property
        ''' <summary>
        ''' Guid.Empty until an ad is assigned.
        ''' </summary>
        <Zenvanex.DAL.ComponentModel.DataAttribute(1, Zenvanex.DAL.ComponentModel.DataType.Common)> _
        <ComponentModel.EditAttribute(True, "广告ID", True, ComponentModel.EditTagType.Text, False)> _
        Property AdID() As Guid Implements IMediaChannels.AdID
            Get
                Return _AdID
            End Get
            Set(ByVal value As Guid)
                _AdID = value
                ' The argument matches the DataAttribute index above; if a setter and its
                ' attribute ever disagreed, Updated would be given another column's index.
                Updated(1)
            End Set
        End Property
        <Zenvanex.DAL.ComponentModel.DataAttribute(2, Zenvanex.DAL.ComponentModel.DataType.Common)> _
        <ComponentModel.EditAttribute(True, "频道简介", True, ComponentModel.EditTagType.Text, False)> _
        Property Detail() As String Implements IMediaChannels.Detail
            Get
                Return _Detail
            End Get
            Set(ByVal value As String)
                _Detail = value
                Updated(2)
            End Set
        End Property
        ''' <summary>
        ''' Raised by one by UpdateFileCountByID for each added file; FileCountChannels ranks on it.
        ''' </summary>
        <Zenvanex.DAL.ComponentModel.DataAttribute(3, Zenvanex.DAL.ComponentModel.DataType.Common)> _
        <ComponentModel.EditAttribute(True, "文件总数", True, ComponentModel.EditTagType.Text, False)> _
        Property FileCount() As Integer Implements IMediaChannels.FileCount
            Get
                Return _FileCount
            End Get
            Set(ByVal value As Integer)
                _FileCount = value
                Updated(3)
            End Set
        End Property
        <Zenvanex.DAL.ComponentModel.DataAttribute(4, Zenvanex.DAL.ComponentModel.DataType.Common)> _
             <ComponentModel.EditAttribute(True, "封面路径", True, ComponentModel.EditTagType.Text, False)> _
        Property ImageUrl() As String Implements IMediaChannels.ImageUrl
            Get
                Return _ImageUrl
            End Get
            Set(ByVal value As String)
                _ImageUrl = value
                Updated(4)
            End Set
        End Property
        <Zenvanex.DAL.ComponentModel.DataAttribute(5, Zenvanex.DAL.ComponentModel.DataType.Common)> _
        <ComponentModel.EditAttribute(True, "是否推荐", True, ComponentModel.EditTagType.Text, False)> _
        Property IsBest() As Boolean Implements IMediaChannels.IsBest
            Get
                Return _IsBest
            End Get
            Set(ByVal value As Boolean)
                _IsBest = value
                Updated(5)
            End Set
        End Property

        <Zenvanex.DAL.ComponentModel.DataAttribute(6, Zenvanex.DAL.ComponentModel.DataType.Common)> _
        <ComponentModel.EditAttribute(True, "是否隐藏", True, ComponentModel.EditTagType.Text, False)> _
        Property IsHide() As Boolean Implements IMediaChannels.IsHide
            Get
                Return _IsHide
            End Get
            Set(ByVal value As Boolean)
                _IsHide = value
                Updated(6)
            End Set
        End Property

        ''' <summary>
        ''' Set to the current time by UpdateFileCountByID.
        ''' </summary>
        <Zenvanex.DAL.ComponentModel.DataAttribute(7, Zenvanex.DAL.ComponentModel.DataType.Common)> _
        <ComponentModel.EditAttribute(True, "最后访问时间", True, ComponentModel.EditTagType.Text, False)> _
        Property LastUpdate() As Date Implements IMediaChannels.LastUpdate
            Get
                Return _LastUpdate
            End Get
            Set(ByVal value As Date)
                ' The full date and time is kept; nothing in this setter truncates it to the day.
                _LastUpdate = value
                Updated(7)
            End Set
        End Property

        <Zenvanex.DAL.ComponentModel.DataAttribute(8, Zenvanex.DAL.ComponentModel.DataType.Common)> _
        <ComponentModel.EditAttribute(True, "频道名称", True, ComponentModel.EditTagType.Text, False)> _
        Property Name() As String Implements IMediaChannels.Name
            Get
                Return _Name
            End Get
            Set(ByVal value As String)
                _Name = value
                Updated(8)
            End Set
        End Property
        ''' <summary>
        ''' Raised together with FileCount on each added file.
        ''' </summary>
        <Zenvanex.DAL.ComponentModel.DataAttribute(9, Zenvanex.DAL.ComponentModel.DataType.Common)> _
        <ComponentModel.EditAttribute(True, "新的文件数", True, ComponentModel.EditTagType.Text, False)> _
        Property NewCount() As Integer Implements IMediaChannels.NewCount
            Get
                Return _NewCount
            End Get
            Set(ByVal value As Integer)
                _NewCount = value
                Updated(9)
            End Set
        End Property

        <Zenvanex.DAL.ComponentModel.DataAttribute(10, Zenvanex.DAL.ComponentModel.DataType.Common)> _
        <ComponentModel.EditAttribute(True, "排序编号", True, ComponentModel.EditTagType.Text, False)> _
        Property Number() As Int32 Implements IMediaChannels.Number
            Get
                Return _Number
            End Get
            Set(ByVal value As Int32)
                _Number = value
                Updated(10)
            End Set
        End Property
        ''' <summary>
        ''' Guid.Empty until a parent is assigned.
        ''' </summary>
        <Zenvanex.DAL.ComponentModel.DataAttribute(11, Zenvanex.DAL.ComponentModel.DataType.Common)> _
             <ComponentModel.EditAttribute(True, "父分类", True, ComponentModel.EditTagType.Text, False)> _
        Property ParentID() As Guid Implements IMediaChannels.ParentID
            Get
                Return _ParentID
            End Get
            Set(ByVal value As Guid)
                _ParentID = value
                Updated(11)
            End Set
        End Property
        ''' <summary>
        ''' The caption reads as whether to show the channel on the home page; since the flag starts
        ''' False, a new channel is not marked for it until this is set.
        ''' </summary>
        <Zenvanex.DAL.ComponentModel.DataAttribute(12, Zenvanex.DAL.ComponentModel.DataType.Common)> _
                <ComponentModel.EditAttribute(True, "是否显示到主页", True, ComponentModel.EditTagType.Text, False)> _
       Property ShowHome() As Boolean Implements IMediaChannels.ShowHome
            Get
                Return _ShowHome
            End Get
            Set(ByVal value As Boolean)
                _ShowHome = value
                Updated(12)
            End Set
        End Property
        ''' <summary>
        ''' Tag holds the highest index, 13, which is why Columns returns 14.
        ''' </summary>
        <Zenvanex.DAL.ComponentModel.DataAttribute(13, Zenvanex.DAL.ComponentModel.DataType.Common)> _
                <ComponentModel.EditAttribute(True, "频道标签", True, ComponentModel.EditTagType.Text, False)> _
       Property Tag() As String Implements IMediaChannels.Tag
            Get
                Return _Tag
            End Get
            Set(ByVal value As String)
                _Tag = value
                Updated(13)
            End Set
        End Property
#End Region
        ''' <summary>
        ''' Each new channel gets a fresh Guid, so a lookup must overwrite ID before selecting.
        ''' </summary>
        Public Sub New()
            ' Writes the field directly rather than through the ID property, so construction does
            ' not call Updated(0); only later assignments through ID do.
            _ID = Guid.NewGuid
        End Sub

#Region "Methods"
        ''' <summary>
        ''' One per DataAttribute index, 0 to 13; a new property takes index 14, and this count
        ''' rises with it.
        ''' </summary>
        Public Overrides ReadOnly Property Columns() As Integer
            Get
                ' This is a literal, not computed from the DataAttribute indices, so the two agree
                ' only while both are edited together.
                Return 14

            End Get
        End Property
        Public Overrides ReadOnly Property TableName() As String
            Get
                ' A fixed string with no attribute on the class carrying the table name, so
                ' renaming the table means changing it here.
                Return "DT_Media_Channels"
            End Get
        End Property
#End Region


    End Class

End Namespace
