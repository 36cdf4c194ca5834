' Shared factory for the MediaAlbums module. Only the private shared _Instance exists, and it
' creates MediaAlbums records and returns the MediaAlbumsService by fixed string keys.
Namespace MediaAlbums
Public Class Provider
    Inherits Activator.ProviderBase
    Private Sub New()
        MyBase.New("BLL", "MediaAlbums")
    End Sub
    Private Shared _Instance As New Provider

    Public Shared Function NewMediaAlbums() As IMediaAlbums
        Return _Instance.NewInstance(Of MediaAlbums)("MediaAlbums")
    End Function

    Public Shared ReadOnly Property MediaAlbumsService() As MediaAlbumsService
        Get
            Return _Instance.GetInstance(Of MediaAlbumsService)("MediaAlbumsService")
        End Get
    End Property

End Class
End Namespace
