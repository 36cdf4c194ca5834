' Declares a user-owned entry with title, tags, URL and creation time that points at a media item
' by Integer ID plus an HD flag.
Imports Zenvanex.DAL
Imports Zenvanex.DAL.ComponentModel
Imports System

Namespace Pack
    Public Interface IPack

#Region "IPack 成员"


        Property ID() As System.Guid

        Property UserName() As String


        Property Tag() As String

        Property Title() As String

        Property Url() As String

        Property CreationDate() As System.DateTime

        '视频ID
        Property MediaID() As Integer

        '是否高清视频
        Property IsHD() As Boolean

#End Region

    End Interface


End Namespace
