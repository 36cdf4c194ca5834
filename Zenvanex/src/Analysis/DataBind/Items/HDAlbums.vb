' Supplies template values for the HD album list: a fixed title, one page of HD albums ordered by
' CreateDate with the newest first, and the current page and page count. The album query and the
' count both use PageSize, so pages of 12 line up with the reported count.
Imports Zenvanex.BLL
Imports System.Web.Configuration
Imports Zenvanex.DAL

Namespace Analysis.DataBind.Items
Public Class HDAlbums
    Inherits SysTagBase

    Public Overrides Function GetTemplateTag(ByVal tagName As String) As Object
        Select Case tagName
            ' Fixed text with no site name.
            Case "Title"
                Return "高清频道 - 示例播客 V5.0"
            Case "HDAlbums"
                Dim order As String = ""

                ' Both arms give the same order, so Type has no effect here.
                Select Case Me.Type
                    Case 0
                        order = "CreateDate DESC"
                    Case Else
                        order = "CreateDate DESC"
                End Select

                Return HDMediaAlbums.Provider.HDMediaAlbumsService.GetPageInstance(Page, PageSize, 0, order)
            Case "ListPageIndex"
                Return Page
            Case "ListPageCount"
                Return HDMediaAlbums.Provider.HDMediaAlbumsService.GetPageCount(Me.PageSize)

        End Select
        Return ""

    End Function

    Public Overrides Property PageSize As Integer
        Get
            Return 12
        End Get
        Set(value As Integer)
        End Set
    End Property
End Class
End Namespace
