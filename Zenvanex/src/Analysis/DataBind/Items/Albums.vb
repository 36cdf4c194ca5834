' Supplies template values for the album list page: a title, one page of albums ordered by
' CreateDate with the newest first, and the current page number and page count. The album query
' and the count both use PageSize, so they stay consistent at 25 per page.
Imports Zenvanex.DAL
Imports Zenvanex.BLL
Imports System.Web
Imports System.Web.Configuration

Namespace Analysis.DataBind.Items
Public Class Albums
    Inherits SysTagBase
    Public Overrides Function GetTemplateTag(ByVal tagName As String) As Object
        Select Case tagName
            Case "Title"
                Return "专辑列表 - " + WebConfigurationManager.AppSettings("Name")
            Case "Albums"
                Dim order As String = ""
                Dim RecordCount As Integer


                ' Both arms give the same order, so Type has no effect here.
                Select Case Me.Type
                    Case 0
                        order = "CreateDate DESC"
                    Case Else
                        order = "CreateDate DESC"
                End Select

                Return MediaAlbums.Provider.MediaAlbumsService.GetPageInstance(Page, PageSize, RecordCount, order)
            Case "ListPageIndex"
                Return Page
            Case "ListPageCount"
                Return MediaAlbums.Provider.MediaAlbumsService.GetPageCount(PageSize, Nothing)
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' Fixed at 25; assignments are ignored.
    ''' </summary>
    Public Overrides Property PageSize As Integer
        Get
            Return 25
        End Get
        Set(value As Integer)
        End Set
    End Property
End Class
End Namespace
