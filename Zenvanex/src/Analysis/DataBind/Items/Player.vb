' Supplies the standard player page's tags from the media whose ID is this item's ID: title, the
' record, its channel name, other media by the same user, related media by tag, and the media
' type.
Namespace Analysis.DataBind.Items
    Public Class Player
        Inherits Items.SysTagBase

        Private medias As BLL.Media.Medias = BLL.Media.Provider.Medias
        Dim AllMedias As DataTable = BLL.Media.Provider.Medias.SelectAllInstance()
        Public Overrides Function GetTemplateTag(ByVal tagName As String) As Object
            ' The lookup runs before the Select for every tag, unknown ones included, so each
            ' GetTagValue call costs one query; if nothing is found, media stays the blank object
            ' from NewMedia.
            Dim media As BLL.Media.Media = BLL.Media.Provider.NewMedia
            media.ID = Me.ID
            medias.Data = media
            If medias.SelectSingleInstance() Then
                media = medias.Data
            End If

            Select Case tagName
                Case "Title"
                    Return "正在播放 - " & media.Name & " - " & System.Web.Configuration.WebConfigurationManager.AppSettings("Name")
                Case "Media"
                    Return media
                Case "ChannelName"
                    Return BLL.MediaChannels.Provider.MediaChannelsService.GetChannelNameByID(media.ChannelID.ToString)
                Case "UserMedia"
                    Return medias.GetMediaByUserName(media.UserName)
                Case "AboatMedia"
                    Return medias.aboatMedia(media.Tag)
                Case "MediaType"
                    ' Reads the type by Me.ID directly, not from the loaded record.
                    Return BLL.Media.Provider.Medias.GetMediaTypeByID(Me.ID)
                Case Else
                    Return ""
            End Select
        End Function
    End Class
End Namespace
