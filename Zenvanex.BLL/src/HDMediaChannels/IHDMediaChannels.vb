' Declares an HD media channel: display text and image, a sort number, file counts, an attached
' ad, home-page and hidden flags, and a parent channel ID so channels can nest.
Imports Zenvanex.DAL
Imports Zenvanex.DAL.ComponentModel
Imports System

Namespace HDMediaChannels
    Public Interface IHDMediaChannels

#Region "IHDMediaChannels 成员"
        Property ID() As System.Guid
        '频道名
        Property Name() As String

        Property ImageUrl() As String
        Property Tag() As String

        Property Detail() As String

        '排序号
        Property Number() As Integer

        Property FileCount() As Integer

        Property NewCount() As Integer

        Property AdID() As Guid

        '最后更新时间
        Property LastUpdate() As Date
        Property ShowHome() As Boolean

        Property IsHide() As Boolean
        Property ParentID() As Guid

        '是否精选
        Property IsBest() As Boolean
#End Region

    End Interface

End Namespace
