Imports Zenvanex.DAL.ComponentModel
Imports ZenvaNex.ComponentModel


Namespace HDMediaAlbums

	''' <summary>
	''' Entity for one row of DT_HDMedia_Albums. Each setter passes its own DataAttribute index to
	''' Updated, so the two numbers must stay equal when a property is added or reordered.
	''' </summary>
	Public Class HDMediaAlbums
		Inherits DAL.DataBase
		Implements MediaAlbums.IMediaAlbums

		''' <summary>
		''' Backing fields. Outside the constructor, each is written only through its property
		''' setter, so Updated is always told about the change.
		''' </summary>
		Private _ID As Guid
		''' <summary>
		''' The constructor sets only _ID and _CreateDate, so _ChannelID keeps Guid's default value
		''' until ChannelID is assigned.
		''' </summary>
		Private _ChannelID As Guid
		''' <summary>
		''' The string fields start as Nothing on a new instance. Their setters store whatever they
		''' are given, including Nothing, with no trimming or length check.
		''' </summary>
		Private _UserName As String
		Private _Name As String
		Private _ImageUrl As String
		Private _Tag As String
		Private _Detail As String
		''' <summary>
		''' The Integer counters start at 0 on a new instance and accept any Integer value,
		''' negatives included, because their setters do no range check.
		''' </summary>
		Private _TotalView As Integer
		Private _TodayUpdate As Integer
		Private _YestodayUpdate As Integer
		Private _WeekUpdate As Integer
		Private _MonthUpdate As Integer
		Private _CreateDate As DateTime
		''' <summary>
		''' _LastUpdate is not set in the constructor, unlike _CreateDate, so it holds DateTime's
		''' default value until LastUpdate is assigned.
		''' </summary>
		Private _LastUpdate As DateTime
		Private _FileCount As Integer
		Private _NewCount As Integer
		''' <summary>
		''' _IsApproved and _IsBest start as False, so a new instance has both flags off until their
		''' setters run.
		''' </summary>
		Private _IsApproved As Boolean
        Private _IsBest As Boolean

        ''' <summary>
        ''' ID is the primary key at index 0. The constructor fills it with a new Guid, so an album
        ''' has an identity before it is ever saved.
        ''' </summary>
        <EditAttribute(True, "专辑ID", True, EditTagType.Normal)> _
        <DataAttribute(0, DataType.PrimaryKey)> _
        Public Property ID() As Guid Implements MediaAlbums.IMediaAlbums.ID
            Get
                Return _ID
            End Get
            Set(ByVal value As Guid)
                ' The field is written before Updated is called, so anything Updated reads back
                ' already sees the new value. The old value is not compared, so assigning the same
                ' Guid again still reports index 0. Every setter below follows this same pattern.
                _ID = value
                Updated(0)
            End Set
        End Property
        ''' <summary>
        ''' After ID, the DataAttribute indexes follow the alphabetical order of the property names,
        ''' not the order of the fields. For example, ChannelID is 1 and CreateDate is 2. A property
        ''' added in alphabetical position would shift every later index, the matching Updated
        ''' calls, and Columns.
        ''' </summary>
        <EditAttribute(True, "频道ID", True, EditTagType.Normal)> _
        <DataAttribute(1)> _
        Public Property ChannelID() As Guid Implements MediaAlbums.IMediaAlbums.ChannelID
            Get
                Return _ChannelID
            End Get
            Set(ByVal value As Guid)
                _ChannelID = value
                ' This argument must stay equal to the DataAttribute(1) above. A mismatch would
                ' report a change under another property's index.
                Updated(1)
            End Set
        End Property
        <EditAttribute(True, "创建时间", True, EditTagType.Normal)> _
        <DataAttribute(2)> _
        Public Property CreateDate() As DateTime Implements MediaAlbums.IMediaAlbums.CreateDate
            Get
                Return _CreateDate
            End Get
            Set(ByVal value As DateTime)
                _CreateDate = value
                ' Assigning CreateDate here replaces the constructor's value and reports index 2.
                ' The constructor's own assignment reports nothing.
                Updated(2)
            End Set
        End Property
        <EditAttribute(True, "简介", True, EditTagType.Normal)> _
        <DataAttribute(3)> _
        Public Property Detail() As String Implements MediaAlbums.IMediaAlbums.Detail
            Get
                Return _Detail
            End Get
            Set(ByVal value As String)
                _Detail = value
                Updated(3)
            End Set
        End Property
        <EditAttribute(True, "总文件数", True, EditTagType.Normal)> _
        <DataAttribute(4)> _
        Public Property FileCount() As Integer Implements MediaAlbums.IMediaAlbums.FileCount
            Get
                Return _FileCount
            End Get
            Set(ByVal value As Integer)
                _FileCount = value
                ' FileCount and NewCount are independent. Setting one does not adjust the other,
                ' and nothing here keeps NewCount at or below FileCount.
                Updated(4)
            End Set
        End Property
        <EditAttribute(True, "图片路径", True, EditTagType.Normal)> _
        <DataAttribute(5)> _
        Public Property ImageUrl() As String Implements MediaAlbums.IMediaAlbums.ImageUrl
            Get
                Return _ImageUrl
            End Get
            Set(ByVal value As String)
                _ImageUrl = value
                Updated(5)
            End Set
        End Property
        <EditAttribute(True, "是否审核", True, EditTagType.Normal)> _
        <DataAttribute(6)> _
        Public Property IsApproved() As Boolean Implements MediaAlbums.IMediaAlbums.IsApproved
            Get
                Return _IsApproved
            End Get
            Set(ByVal value As Boolean)
                _IsApproved = value
                ' IsApproved and IsBest are separate flags. Setting one never changes the other.
                Updated(6)
            End Set
        End Property
        <EditAttribute(True, "是否推荐", True, EditTagType.Normal)> _
        <DataAttribute(7)> _
        Public Property IsBest() As Boolean Implements MediaAlbums.IMediaAlbums.IsBest
            Get
                Return _IsBest
            End Get
            Set(ByVal value As Boolean)
                _IsBest = value
                Updated(7)
            End Set
        End Property
        <EditAttribute(True, "最后访问时间", True, EditTagType.Normal)> _
        <DataAttribute(8)> _
        Public Property LastUpdate() As DateTime Implements MediaAlbums.IMediaAlbums.LastUpdate
            Get
                Return _LastUpdate
            End Get
            Set(ByVal value As DateTime)
                _LastUpdate = value
                ' No other setter touches LastUpdate, so changing Name, Tag or a counter does not
                ' refresh it. It changes only when assigned directly.
                Updated(8)
            End Set
        End Property
        ''' <summary>
        ''' The visit counters (MonthUpdate, TodayUpdate, TotalView, WeekUpdate, YestodayUpdate) are
        ''' plain setters. No daily, weekly or monthly rollover is done in this class.
        ''' </summary>
        <EditAttribute(True, "本月访问量", True, EditTagType.Normal)> _
        <DataAttribute(9)> _
        Public Property MonthUpdate() As Integer Implements MediaAlbums.IMediaAlbums.MonthUpdate
            Get
                Return _MonthUpdate
            End Get
            Set(ByVal value As Integer)
                _MonthUpdate = value
                ' The counter is simply stored. Callers must compute the new value themselves, for
                ' example reading 5 and assigning 6 to count one more visit.
                Updated(9)
            End Set
        End Property
        <EditAttribute(True, "专辑名称", True, EditTagType.Normal)> _
        <DataAttribute(10)> _
        Public Property Name() As String Implements MediaAlbums.IMediaAlbums.Name
            Get
                Return _Name
            End Get
            Set(ByVal value As String)
                _Name = value
                ' The Name setter is reached through the property or through the IMediaAlbums.Name
                ' interface member. Both paths run the same Updated(10) call.
                Updated(10)
            End Set
        End Property
        <EditAttribute(True, "新文件数", True, EditTagType.Normal)> _
        <DataAttribute(11)> _
        Public Property NewCount() As Integer Implements MediaAlbums.IMediaAlbums.NewCount
            Get
                Return _NewCount
            End Get
            Set(ByVal value As Integer)
                _NewCount = value
                Updated(11)
            End Set
        End Property
        <EditAttribute(True, "专辑标签", True, EditTagType.Normal)> _
        <DataAttribute(12)> _
        Public Property Tag() As String Implements MediaAlbums.IMediaAlbums.Tag
            Get
                Return _Tag
            End Get
            Set(ByVal value As String)
                _Tag = value
                ' Tag is stored as a single string. No splitting or normalisation happens in this
                ' class.
                Updated(12)
            End Set
        End Property
        <EditAttribute(True, "今日访问量", True, EditTagType.Normal)> _
        <DataAttribute(13)> _
        Public Property TodayUpdate() As Integer Implements MediaAlbums.IMediaAlbums.TodayUpdate
            Get
                Return _TodayUpdate
            End Get
            Set(ByVal value As Integer)
                _TodayUpdate = value
                Updated(13)
            End Set
        End Property
        <EditAttribute(True, "总访问数", True, EditTagType.Normal)> _
        <DataAttribute(14)> _
        Public Property TotalView() As Integer Implements MediaAlbums.IMediaAlbums.TotalView
            Get
                Return _TotalView
            End Get
            Set(ByVal value As Integer)
                _TotalView = value
                ' TotalView is not derived from the day, week or month counters. Setting
                ' TodayUpdate from 3 to 4 leaves TotalView unchanged.
                Updated(14)
            End Set
        End Property
        <EditAttribute(True, "用户名称", True, EditTagType.Normal)> _
        <DataAttribute(15)> _
        Public Property UserName() As String Implements MediaAlbums.IMediaAlbums.UserName
            Get
                Return _UserName
            End Get
            Set(ByVal value As String)
                _UserName = value
                ' UserName uses index 15. It is the only index that separates the two visit
                ' counters TotalView (14) and WeekUpdate (16) in the alphabetical run.
                Updated(15)
            End Set
        End Property
        <EditAttribute(True, "本周访问量", True, EditTagType.Normal)> _
        <DataAttribute(16)> _
        Public Property WeekUpdate() As Integer Implements MediaAlbums.IMediaAlbums.WeekUpdate
            Get
                Return _WeekUpdate
            End Get
            Set(ByVal value As Integer)
                _WeekUpdate = value
                Updated(16)
            End Set
        End Property
        <EditAttribute(True, "昨日访问量", True, EditTagType.Normal)> _
        <DataAttribute(17)> _
        Public Property YestodayUpdate() As Integer Implements MediaAlbums.IMediaAlbums.YestodayUpdate
            Get
                Return _YestodayUpdate
            End Get
            Set(ByVal value As Integer)
                _YestodayUpdate = value
                ' Index 17 is the highest DataAttribute index, which is why Columns returns 18.
                Updated(17)
            End Set
        End Property

        ''' <summary>
        ''' Must equal the number of DataAttribute indexes, which run from 0 through 17.
        ''' </summary>
        Public Overrides ReadOnly Property Columns() As Integer
            Get
                ' Indexes 0 through 17 give 17 - 0 + 1 = 18 columns. Adding DataAttribute(18)
                ' would require returning 19 here.
                Return 18
            End Get
        End Property

        ''' <summary>
        ''' Name of the table that this entity's rows belong to.
        ''' </summary>
        Public Overrides ReadOnly Property TableName() As String
            Get
                ' The name is a fixed literal, so every instance maps to the same table whatever
                ' its ChannelID or UserName holds.
                Return "DT_HDMedia_Albums"
            End Get
        End Property

        ''' <summary>
        ''' Defaults for a new album. The fields are set directly rather than through the setters,
        ''' so Updated is not called for index 0 or 2 here.
        ''' </summary>
        Public Sub New()
            ' NewGuid produces a fresh value for each instance. Two albums created in a row
            ' therefore get distinct IDs, and any later assignment through ID replaces this value
            ' and reports index 0.
            Me._ID = System.Guid.NewGuid()
            ' CreateDate takes local server time from DateTime.Now, not UTC.
            Me._CreateDate = System.DateTime.Now
        End Sub
    End Class
End Namespace
