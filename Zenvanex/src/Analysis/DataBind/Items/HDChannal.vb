' Supplies template values for a single HD channel page, filtering HD media by ChannelID at 12 per
' page and showing page numbers in reverse. getPageCount and GetTemplateTag each build the same
' ChannelID filter, and the count is queried again on every call. This lets the last internal page
' be detected and served as the channel's newest 12 uploads.
Imports Zenvanex.BLL
Imports Zenvanex.DAL
Imports System.Web.Configuration


Namespace Analysis.DataBind.Items
Public Class HDChannal
    Inherits SysTagBase
    Public Overrides Property PageSize As Integer
        Get
            Return 12
        End Get
        Set(value As Integer)
        End Set
    End Property

    ''' <summary>
    ''' Counts pages for this channel only, using PageSize so the result matches the paged query.
    ''' </summary>
    Public Function getPageCount() As Integer

        Dim arr As New ArrayList
        arr.Add(New SqlWhereParam("ChannelID", Me.ID, SqlWhereType.Equals, LogicType.And))
        Return HDMedia.Provider.HDMedias.GetPageCount(Me.PageSize, arr)
    End Function
    Public Overrides Function GetTemplateTag(ByVal tagName As String) As Object

        Dim arr As New ArrayList
        arr.Add(New SqlWhereParam("ChannelID", Me.ID, SqlWhereType.Equals, LogicType.And))

        Select Case tagName
            Case "Title"
                Return "高清频道 - " + WebConfigurationManager.AppSettings("Name")

            Case "HDMediasByHdChannels"
                Dim Order As String = ""

                Select Case Me.Type
                    Case 0
                        Order = "UploadDate"
                    Case Else
                        Order = "UploadDate"
                End Select

                ' Example: with 4 pages, Page 4 returns the newest 12 through SelectTop and
                ' ListPageIndex shows it as 1; Page 1 shows as 4.
                If (Page = getPageCount()) Then
                    Return HDMedia.Provider.HDMedias.SelectTop(12, arr, "UploadDate DESC")
                Else
                    Return HDMedia.Provider.HDMedias.GetPageInstanceByWhereList(Me.Page, Me.PageSize, Nothing, arr, Order)
                End If

            Case "ListPageIndex"
                Return getPageCount() - Me.Page + 1
            Case "ListPageCount"
                ' Uses GetPageCountByChannelID, also at PageSize.
                Return HDMedia.Provider.HDMedias.GetPageCountByChannelID(Me.ID, Me.PageSize)
        End Select
        Return ""

    End Function


End Class
End Namespace
