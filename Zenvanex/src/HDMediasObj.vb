' Thin wrapper over one HD media object taken from the provider when the instance is created. Each
' method passes its arguments unchanged to the same-named method and returns the result, so the
' behaviour on empty or unknown IDs, tags and counts is whatever that object does.
Imports Microsoft.VisualBasic

Public Class HDMediasObj
    Dim hdMe As Zenvanex.BLL.HDMedia.HDMedias = Zenvanex.BLL.HDMedia.Provider.HDMedias

    Function GetChannelName(ByVal channelID As String) As String
        Return hdMe.GetChannelName(channelID)
    End Function

    Function GetMediaByChannelID(ByVal _ID As String) As DataTable
        Return hdMe.GetMediaByChannelID(_ID)
    End Function

    Function GetMediaTop4ByChannelID(ByVal _ID As String) As DataTable
        Return hdMe.GetMediaTop4ByChannelID(_ID)
    End Function

    Function GetMediaByTag(ByVal tag As String) As DataTable
        Return hdMe.GetMediaByTag(tag)
    End Function

    Function GetImgUrl(ByVal id As String) As String
        Return hdMe.GetImgUrl(id)
    End Function

    ''' <summary>
    ''' Unlike the MediasObj version, this overload takes no extension argument and forwards exactly
    ''' three values.
    ''' </summary>
    Function GetImgUrl(ByVal serverDomain As String, ByVal fileName As String, ByVal imageUrl As String) As String
        Return hdMe.GetImgUrl(serverDomain, fileName, imageUrl)
    End Function

    Function HotHDMedias(ByVal count As Integer) As DataTable
        Return hdMe.HotHDMedias(count)
    End Function

    Function NewHDMedias(ByVal count As Integer) As DataTable
        Return hdMe.NewHDMedias(count)
    End Function

    ''' <summary>
    ''' TotHDMdias keeps the spelling of the method it forwards to.
    ''' </summary>
    Function TotHDMdias(ByVal count As Integer) As DataTable
        Return hdMe.TotHDMdias(count)
    End Function

    Function PointHDMdias(ByVal count As Integer) As DataTable
        Return hdMe.PointHDMdias(count)
    End Function
End Class
