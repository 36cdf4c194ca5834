' Declares the media record interface together with enumerations for conversion work, conversion
' state, media kind and server role. The Edit attributes pair each enumeration member with the
' label an editor shows. All enumerations here are Byte-backed and numbered from zero in
' declaration order.
Namespace Media
	Public Enum ConvertAction As Byte
		[Convert]
		Image
	End Enum

	''' <summary>
	''' Ordinals run from NotConverted 0 to FailConverted 4; NotConverted and InQueue share one
	''' display label.
	''' </summary>
	<ZenvaNex.ComponentModel.Edit(True, "{NotConverted:等待转换,InQueue:等待转换,Converting:正在转换,IsConverted:转换完成,FailConverted:转换失败}", False, ZenvaNex.ComponentModel.EditTagType.None, False)> _
	Public Enum ConvertType As Byte
		NotConverted
		InQueue
		Converting
		IsConverted
		FailConverted
	End Enum

	Public Interface IMedia
		''' <summary>
		''' ID2 is a GUID and ID an Integer; this member list matches IHDMedia exactly.
		''' </summary>
		Property ID2() As Guid
		Property ID() As Integer
		Property UserName() As String
		Property ChannelID() As Guid
		Property AlbumID() As Guid
		Property ServerID() As Guid
		Property Name() As String
		Property ImageUrl() As String
		Property Tag() As String
		Property Detail() As String
		Property FileName() As String
		Property FileExt() As String
		Property FileSize() As Date
		Property TotalView() As Integer
		Property TodayView() As Integer
		Property YestodayView() As Integer
		Property WeekView() As Integer
		Property MonthView() As Integer
		Property LastView() As Date
		Property DigCount() As Integer
		Property PaiCount() As Integer
		Property CommentCount() As Integer
		Property PackCount() As Integer
		Property ReferCount() As Integer
		Property IsApproved() As Boolean
		Property IsConverted() As Boolean
		Property UploadDate() As Date
		Property MediaType() As Integer
		Property Download() As Boolean
		Property IsBest() As Boolean
		Property Point() As Integer
		Property UserBest() As Boolean
		Property UserTop() As Boolean
		Property PointCount() As Integer
		Property UpdateTime() As Date
		Property Converted() As String
		Property IsHot() As Boolean
		Property ImageBest() As Boolean
		Property Number() As Integer
	End Interface

	<ZenvaNex.ComponentModel.Edit(True, "{Video:上传的视频,Record:录制的视频,Audio:上传的音频}", False, ZenvaNex.ComponentModel.EditTagType.None, False)> _
	Public Enum MediaType As Byte
		Video
		Record
		Audio
		''' <summary>
		''' Alias for Video, so both names carry the value 0.
		''' </summary>
		Vidoe = Video
	End Enum

	''' <summary>
	''' Same members in the same order as Server.ServerType, so a value keeps its number between the
	''' two, e.g. Files is 3 in both.
	''' </summary>
	<ZenvaNex.ComponentModel.Edit(True, "{Web:网页服务器,Data:数据服务器,Converter:转换服务器,Files:文件服务器,Recorder:录制服务器}", False, ZenvaNex.ComponentModel.EditTagType.None, False)> _
	Public Enum ServerType As Byte
		Web
		Data
		Converter
		Files
		Recorder
	End Enum
End Namespace
