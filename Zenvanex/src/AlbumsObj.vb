Imports Microsoft.VisualBasic
''' <summary>
''' Thin pass-through over the shared album service. Every member forwards its arguments unchanged
''' and returns the service result as is.
''' </summary>
Public Class AlbumsObj
    Dim aml As Zenvanex.BLL.MediaAlbums.MediaAlbumsService = Zenvanex.BLL.MediaAlbums.Provider.MediaAlbumsService
    ''' <summary>
    ''' PageCount is ByRef, so the page count the service writes reaches the caller.
    ''' </summary>
    Function getAlbumsByUserName(ByVal CurrentPage As Integer, ByVal PageSize As Integer, ByRef PageCount As Integer, ByVal Name As String, ByVal oder As String) As System.Data.DataTable
        Return aml.getAlbumsByUserName(CurrentPage, PageSize, PageCount, Name, oder)
    End Function

    Function GetImgUrl(ByVal id As String) As String
        Return aml.GetImgUrl(id)
    End Function

    Function TotAlbums(ByVal count As Integer) As DataTable
        Return aml.TotAlbums(count)
    End Function

    Function MonthAlbums(ByVal count As Integer) As DataTable
        Return aml.MonthAlbums(count)
    End Function

    Function WeekAlbums(ByVal count As Integer) As DataTable
        Return aml.WeekAlbums(count)
    End Function
End Class
