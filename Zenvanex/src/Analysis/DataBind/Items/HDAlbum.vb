' Supplies template values for a single HD album page: a title, one page of the album's HD media
' with the newest first, and paging numbers. GetTemplateTag builds an AlbumID filter from ID
' before it matches the tag. The media query and the page count both use a PageSize of 8, and
' pages are numbered forward.
Imports Zenvanex.DAL
Imports Zenvanex.BLL
Imports System.Web.Configuration
Imports System.Collections.ArrayList


Namespace Analysis.DataBind.Items
Public Class HDAlbum
    Inherits SysTagBase
    Public Overrides Function GetTemplateTag(ByVal tagName As String) As Object

        Dim arr As New ArrayList
        ' ID is passed as it stands, not converted to a Guid.
        arr.Add(New SqlWhereParam("AlbumID", Me.ID, SqlWhereType.Equals, LogicType.And))
        Select Case tagName
            Case "Title"
                Return "高清专辑 - " + WebConfigurationManager.AppSettings("Name")
            Case "HDMediasByHDAlbum"
                Dim order As String = ""

                Select Case Me.Type
                    Case 0
                        order = "UploadDate DESC"
                    Case Else
                        order = "UploadDate DESC"
                End Select

                Return HDMedia.Provider.HDMedias.GetPageInstanceByWhereList(Me.Page, Me.PageSize, Nothing, arr, order)
            Case "ListPageIndex"
                Return Me.Page
            Case "ListPageCount"
                Return HDMedia.Provider.HDMedias.GetPageCountByAlbumID(Me.ID, Me.PageSize)
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' Fixed at 8; assignments are ignored.
    ''' </summary>
    Public Overrides Property PageSize As Integer
        Get
            Return 8
        End Get
        Set(value As Integer)
        End Set
    End Property
End Class
End Namespace
