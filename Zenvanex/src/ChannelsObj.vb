' Thin wrapper forwarding channel image-URL and file-count queries unchanged to one media channel
' service that each instance takes from the provider.
Imports Microsoft.VisualBasic

Public Class ChannelsObj
    Dim chan As Zenvanex.BLL.MediaChannels.MediaChannelsService = Zenvanex.BLL.MediaChannels.Provider.MediaChannelsService
    Function GetImgUrl(ByVal id As String) As String
        Return chan.GetImgUrl(id)
    End Function
    Function FileCountChannels(ByVal count As Integer) As DataTable
        Return chan.FileCountChannels(count)
    End Function
End Class
