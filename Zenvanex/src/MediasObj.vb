' Thin wrapper over one media object taken from the provider when the instance is created. Each
' method forwards its arguments unchanged to the same-named method and returns the DataTable or
' string it produces, so results for bad IDs, tags or counts are decided there.
Imports Microsoft.VisualBasic
Imports System.Data
Public Class MediasObj
    Dim med As Zenvanex.BLL.Media.Medias = Zenvanex.BLL.Media.Provider.Medias
    Function GetMediaByChannelID(ByVal _ID As String) As DataTable
        Return med.GetMediaByChannelID(_ID)
    End Function

    Function GetMediaTop1ByChannelID(ByVal _ID As String) As DataTable
        Return med.GetMediaTop1ByChannelID(_ID)
    End Function

    Function HotMedias(ByVal count As Integer) As DataTable
        Return med.HotMedias(count)
    End Function

    Function NewMedias(ByVal count As Integer) As DataTable
        Return med.NewMedias(count)
    End Function

    Function TotMedias(ByVal count As Integer) As DataTable
        Return med.TotMedias(count)
    End Function

    Function PointMedias(ByVal count As Integer) As DataTable
        Return med.PointMedias(count)
    End Function

    Function WeekMedias(ByVal count As Integer) As DataTable
        Return med.WeekMedias(count)
    End Function

    Function MonthMedias(ByVal count As Integer) As DataTable
        Return med.MonthMedias(count)
    End Function

    Function isbestMedia(ByVal count As Integer) As DataTable
        Return med.isbestMedia(count)
    End Function

    Function GetMediaByTag(ByVal tag As String) As DataTable
        Return med.GetMediaByTag(tag)
    End Function

    Function GetImgUrl(ByVal id As String) As String
        Return med.GetImgUrl(id)
    End Function

    ''' <summary>
    ''' The optional ext defaults to ".jpg", so a call such as GetImgUrl(domain, name, url) forwards
    ''' ".jpg" as the fourth argument; any other extension must be passed explicitly, including its
    ''' leading dot if the callee expects one.
    ''' </summary>
    Function GetImgUrl(ByVal serverDomain As String, ByVal fileName As String, ByVal imageUrl As String, Optional ByVal ext As String = ".jpg") As String
        Return med.GetImgUrl(serverDomain, fileName, imageUrl, ext)
    End Function
End Class
