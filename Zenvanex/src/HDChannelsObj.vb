' Thin wrapper passing each call's arguments unchanged to the same-named method of one HD channel
' service, taken from the provider when the instance is created, and returning its result.
Imports Microsoft.VisualBasic

Public Class HDChannelsObj
    Dim hdChan As Zenvanex.BLL.HDMediaChannels.HDMediaChannelsService = Zenvanex.BLL.HDMediaChannels.Provider.HDMediaChannelsService

    Function GetChannelTop(ByVal num As Integer) As DataTable
        Return hdChan.GetChannelTop(num)
    End Function

    Function FileCountHDChannels(ByVal count As Integer) As DataTable
        Return hdChan.FileCountHDChannels(count)
    End Function

    ''' <summary>
    ''' The count is forwarded as given, with no range check here.
    ''' </summary>
    Function NewHDChannels(ByVal count As Integer) As DataTable
        Return hdChan.NewHDChannels(count)
    End Function

    Function GetImgUrl(ByVal id As String) As String
        Return hdChan.GetImgUrl(id)
    End Function
End Class
