' Supplies template values for a single video album page: a title, one page of the album's media,
' the album record itself, and paging numbers. GetTemplateTag builds an AlbumID filter from ID
' before it matches the tag, then passes that filter to the media provider. The page size of eight
' is used in the media query, in the page count and in PageSize.
Imports Zenvanex.DAL
Imports Zenvanex.BLL
Imports System.Web.Configuration

Namespace Analysis.DataBind.Items
Public Class Album
    Inherits SysTagBase
    Public Overrides Function GetTemplateTag(ByVal tagName As String) As Object
        Dim ht As New ArrayList
        ' New Guid runs before the tag is matched, so an ID that cannot form a GUID makes even the
        ' Title tag throw.
        Dim _id = New Guid(Me.ID)
        ht.Add(New SqlWhereParam("AlbumID", _id, SqlWhereType.Equals, LogicType.And))
        Select Case tagName
            Case "Title"
                Return "视频专辑 - " + WebConfigurationManager.AppSettings("Name")
            Case "MediasByAlbum"
                Dim order As String = ""

                ' Both arms give the same order, so Type does not change the result here.
                Select Case Me.Type
                    Case 0
                        order = "UploadDate DESC"
                    Case Else
                        order = "UploadDate DESC"
                End Select
                Dim RecordCount As Integer = 0
                Return Media.Provider.Medias.GetPageInstanceByWhereList(Me.Page, 8, RecordCount, ht, order)
            Case "AlbumTop1"
                Dim mediaAlbum As MediaAlbums.MediaAlbums = CType(MediaAlbums.Provider.NewMediaAlbums(), MediaAlbums.MediaAlbums)
                mediaAlbum.ID = New Guid(Me.ID)
                ' The service works through its Data property: the key goes in first,
                ' SelectSingleInstance fills it, and the loaded album is read back from Data.
                With MediaAlbums.Provider.MediaAlbumsService
                    .Data = mediaAlbum
                    .SelectSingleInstance()
                    mediaAlbum = .Data
                End With

                Return mediaAlbum
            Case "ListPageIndex"
                Return Page
            Case "ListPageCount"
                Return Media.Provider.Medias.GetPageCountByAlbumID(Me.ID, 8)
        End Select
        Return ""
    End Function
    ''' <summary>
    ''' The setter discards assignments, so the size stays 8.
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
