Imports Zenvanex.DAL
Imports Zenvanex.BLL.Media
Imports Zenvanex.BLL.MediaChannels
Imports System.Web.UI.WebControls
Imports System.Web.Configuration
Imports Zenvanex.BLL.Comment
Imports System.Text

Namespace Analysis.DataBind.Items

    ''' <summary>
    ''' Resolves template tag names into values for the media item whose ID is inherited from
    ''' SysTagBase, giving strings, the Media object or DataTables for binding.
    ''' </summary>
    Public Class PhonePlayer : Inherits SysTagBase

        Dim medias As Medias = Zenvanex.BLL.Media.Provider.Medias
        ''' <summary>
        ''' Holds the single IsApproved = True condition that the constructor uses to load
        ''' AllMedias.
        ''' </summary>
        Dim whereList As New ArrayList
        Dim AllMedias As New DataTable

        Sub New()
            Me.whereList.Add(New SqlWhereParam("IsApproved", True, SqlWhereType.Equal, LogicType.And))
            AllMedias = Zenvanex.BLL.Media.Provider.Medias.SelectsInstance(whereList, "")
        End Sub

        ''' <summary>
        ''' Every call reloads the media by ID; if SelectSingleInstance fails, mediaItem stays the
        ''' new blank object with only ID set, and tags read its default fields.
        ''' </summary>
        Public Overrides Function GetTemplateTag(ByVal tagName As String) As Object
            Dim mediaItem As Media = Zenvanex.BLL.Media.Provider.NewMedia()
            mediaItem.ID = ID
            medias.Data = mediaItem
            If medias.SelectSingleInstance Then
                mediaItem = medias.Data
            End If
            Select Case tagName
                Case "Title"
                    ' A fixed prefix, the media name and AppSettings "Name"; a missing setting is
                    ' Nothing, which & joins as empty.
                    Return "正在播放 - " & mediaItem.Name & " - " & WebConfigurationManager.AppSettings("Name")
                Case "Media"
                    Return mediaItem
                Case "ChannelName"
                    Return Zenvanex.BLL.MediaChannels.Provider.MediaChannelsService.GetChannelNameByID(mediaItem.ChannelID.ToString)
                Case "UserMedia"
                    Return medias.GetMediaByUserName(mediaItem.UserName)
                Case "AboatMedia" '相似节目
                    Return medias.aboatMedia(mediaItem.Tag)
                Case "MediaType"
                    ' Uses Me.ID directly rather than the loaded item, so it does not depend on
                    ' the lookup above.
                    Return Zenvanex.BLL.Media.Provider.Medias.GetMediaTypeByID(Me.ID)
                Case "Comment" '评论
                    ' Comments are fetched by ID2, not ID; a "contxt" column is added and filled
                    ' with each row's decoded Context, leaving the raw column as it was.
                    Dim oDataTable As DataTable = BLL.Comment.Provider.Comments.GetCommentByArticleID(mediaItem.ID2.ToString)
                    oDataTable.Columns.Add(New DataColumn("contxt", GetType(String)))
                    For Each dr As Object In oDataTable.Rows
                        Dim Context As String = UTF8Decode(dr("Context"))
                        dr("contxt") = Context
                    Next
                    Return oDataTable
                Case Else
                    ' Unknown tags give an empty string rather than Nothing.
                    Return ""
            End Select
        End Function

        ''' <summary>
        ''' utf-8 解码
        ''' </summary>
        ''' <param name="sInPut">转换内容</param>
        ''' <param name="sChar">分隔符(16进制ASCII码的前面那个字母 ,例%E5%95%86 分隔符是"%")</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Function UTF8Decode(ByVal sInPut As String, Optional ByVal sChar As String = "%") As String
            ' Three bytes only, so a group is decoded only as three escaped bytes; shorter or
            ' longer escape runs pass through as literal text.
            Dim bBuffer(2) As Byte
            Dim sDecode As String = ""
            Dim i As Integer
            For i = 0 To sInPut.Length - 1
                If sInPut.Substring(i, 1) <> sChar Then
                    sDecode &= sInPut.Substring(i, 1)
                Else
                    ' Needs 9 characters from i: the separator plus two hex digits, three times,
                    ' with separators at offsets 0, 3 and 6 and hex pairs at 1, 4 and 7.
                    If sInPut.Length - i >= 9 AndAlso sInPut.Substring(i + 3, 1) = sChar AndAlso sInPut.Substring(i + 6, 1) = sChar _
                        AndAlso Byte.TryParse(sInPut.Substring(i + 1, 2), System.Globalization.NumberStyles.AllowHexSpecifier, System.Globalization.CultureInfo.InvariantCulture, bBuffer(0)) _
                        AndAlso Byte.TryParse(sInPut.Substring(i + 4, 2), System.Globalization.NumberStyles.AllowHexSpecifier, System.Globalization.CultureInfo.InvariantCulture, bBuffer(1)) _
                        AndAlso Byte.TryParse(sInPut.Substring(i + 7, 2), System.Globalization.NumberStyles.AllowHexSpecifier, System.Globalization.CultureInfo.InvariantCulture, bBuffer(2)) Then
                        ' Bytes that are not valid UTF-8 become replacement characters rather than
                        ' an error.
                        sDecode &= System.Text.Encoding.UTF8.GetString(bBuffer)
                        ' With the loop's own step this skips the whole 9-character group.
                        i += 8
                    Else
                        ' A lone or malformed separator is copied literally, and scanning goes on
                        ' at the next character.
                        sDecode &= sInPut.Substring(i, 1)
                    End If
                End If
            Next
            UTF8Decode = sDecode

        End Function


    End Class

End Namespace
