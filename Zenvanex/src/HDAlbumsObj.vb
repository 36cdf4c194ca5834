' Thin wrapper passing each call's arguments unchanged to the same-named method of one HD album
' service held per instance and returning its result.
Imports Microsoft.VisualBasic

Public Class HDAlbumsObj
    Dim HDAml As Zenvanex.BLL.HDMediaAlbums.HDMediaAlbumsService = Zenvanex.BLL.HDMediaAlbums.Provider.HDMediaAlbumsService

    Function TotHDAlbums(ByVal count As Integer) As DataTable
        Return HDAml.TotHDAlbums(count)
    End Function

    Function WeekHDAlbums(ByVal count As Integer) As DataTable
        Return HDAml.WeekHDAlbums(count)
    End Function

    Function GetImgUrl(ByVal id As String) As String
        Return HDAml.GetImgUrl(id)
    End Function
End Class
