' Declares one HD media item. It covers identity, owner, channel, album and storage server,
' descriptive text and file details. It also covers view counters by period, interaction counters,
' moderation and feature flags, and conversion state. Its member list is identical to IMedia's,
' but neither interface inherits the other, so an object implementing one is not usable as the
' other.
Imports Zenvanex.DAL
Imports Zenvanex.DAL.ComponentModel
Imports System
Imports Zenvanex.BLL.Media

Namespace HDMedia

#Region "IHDMedia 成员"

    Public Interface IHDMedia

        ''' <summary>
        ''' Two identifiers: a GUID and an Integer. IPack and VisitIPList refer to media by an
        ''' Integer MediaID plus an IsHD flag, which lines up with this Integer ID.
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

#End Region

End Namespace
