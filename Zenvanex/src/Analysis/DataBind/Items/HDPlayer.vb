' Supplies the HD player page's tags by looking up the HD media whose ID is this item's ID: its
' name for the title, the record itself, and related media found by its tag.
Namespace Analysis.DataBind.Items
    Public Class HDPlayer
        Inherits SysTagBase

        Private medias As BLL.HDMedia.HDMedias = BLL.HDMedia.Provider.HDMedias
        Dim AllMedias As DataTable = BLL.HDMedia.Provider.HDMedias.SelectAllInstance()
        Public Overrides Function GetTemplateTag(ByVal tagName As String) As Object
            Select Case tagName
                Case "Title"
                    ' If the lookup fails, media stays the fresh object from NewHDMedia, and the
                    ' title uses whatever Name that object has.
                    Dim media As BLL.HDMedia.HDMedia = BLL.HDMedia.Provider.NewHDMedia
                    media.ID = Me.ID
                    medias.Data = media
                    If medias.SelectSingleInstance() Then
                        media = medias.Data
                    End If
                    ' The suffix is a fixed literal, not the configured Name setting that the
                    ' other items append.
                    Return "正在播放 - " & media.Name & " - 示范视频站 V5.0"
                Case "HdMedia"
                    Dim media As BLL.HDMedia.HDMedia = BLL.HDMedia.Provider.NewHDMedia
                    media.ID = Me.ID
                    medias.Data = media
                    ' When no record is found, this case falls out of the Select and the function
                    ' returns Nothing, so GetTagValue tries Common.GetValue and, failing that,
                    ' returns an empty string.
                    If medias.SelectSingleInstance() Then
                        media = medias.Data
                        Return media
                    End If
                Case "AboatHdMedia"
                    Dim media As BLL.HDMedia.HDMedia = BLL.HDMedia.Provider.NewHDMedia
                    media.ID = Me.ID
                    medias.Data = media
                    If medias.SelectSingleInstance() Then
                        media = medias.Data
                    End If
                    ' Without a found record, GetMediaByTag receives the Tag of the blank media
                    ' object.
                    Return medias.GetMediaByTag(media.Tag)
                Case "ID"
                    Return ID
                Case Else
                    Return ""
            End Select
        End Function
    End Class
End Namespace
