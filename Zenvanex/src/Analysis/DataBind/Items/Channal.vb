' Supplies template values for a single channel page, filtering media by ChannelID with 16 items
' per page and numbering pages in reverse. getPageCount builds the same ChannelID filter as
' GetTemplateTag and queries the count again on each call. As a result, the Medias and
' ListPageIndex tags each go back to the provider.
Imports Zenvanex.BLL
Imports Zenvanex.DAL
Imports System.Web
Imports System.Web.Configuration
Namespace Analysis.DataBind.Items
Public Class Channal
    Inherits SysTagBase
    Public Function getPageCount() As Integer
        Dim arr As New ArrayList
        arr.Add(New SqlWhereParam("ChannelID", Me.ID, SqlWhereType.Equals, LogicType.And))
        Return Media.Provider.Medias.GetPageCount(16, arr)
    End Function
    Public Overrides Function GetTemplateTag(ByVal tagName As String) As Object
        Dim arr As New ArrayList
        arr.Add(New SqlWhereParam("ChannelID", Me.ID, SqlWhereType.Equals, LogicType.And))

        Select Case tagName
            Case "Title"
                ' The channel name is looked up by ID and a fixed suffix is appended.
                Return MediaChannels.Provider.MediaChannelsService.GetChannelNameByID(Me.ID) & "频道"
            Case "MediasByChannels"
                Dim order As String = ""


                Select Case Me.Type
                    Case 0
                        order = "UploadDate"
                    Case Else
                        order = "UploadDate"
                End Select


                ' Example: with 3 pages, Page 3 returns the channel's newest 16 uploads through
                ' SelectTop and is displayed as page 1. Pages 1 and 2 are paged by UploadDate with
                ' no DESC.
                If (Page = getPageCount()) Then
                    Return Media.Provider.Medias.SelectTop(16, arr, "UploadDate DESC")
                Else
                    Return Media.Provider.Medias.GetPageInstanceByWhereList(Me.Page, 16, 0, arr, order)
                End If

            Case "ListPageIndex"
                Return getPageCount() - Me.Page + 1
            Case "ListPageCount"
                ' Uses GetPageCountByChannelID rather than getPageCount, both at 16 per page.
                Return Media.Provider.Medias.GetPageCountByChannelID(Me.ID, 16)

        End Select
        Return ""


    End Function
End Class
End Namespace
