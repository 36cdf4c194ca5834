' Resolves site-wide template tags that do not depend on the page type. IsCommonTag tests a name
' against a fixed pipe-separated list. GetValue maps names to values: the site name, the top eight
' media, or new helper objects for templates to call.
Imports System.Linq
Imports System.Web
Imports System.Web.Configuration
Imports Zenvanex.BLL
Imports Zenvanex.Output.Items

Namespace Analysis.DataBind.Items
Public Class Common
    Public Shared Function IsCommonTag(ByVal tagName As String) As Boolean
        ' Contains on a string array compares exactly and is case-sensitive, so "Title" does not
        ' match "title".
        Dim str = "title|Top8|Medias|HDMedias"

        Return str.Split("|"c).Contains(tagName)
    End Function
    Public Shared Function GetValue(ByVal tagName As String) As Object

        ' GetValue accepts more names than IsCommonTag lists, and Medias and HDMedias fall through
        ' to the empty string at the end.
        Select Case tagName
            Case "title"
                Return WebConfigurationManager.AppSettings("Name")
            Case "Top8"
                Return Media.Provider.Medias.GetMediaTop(8)
            Case "MediasObj"
                Return New MediasObj
            Case "HDMediasObj"
                Return New HDMediasObj
            Case "Cache"
                Return New Zenvanex.Output.Items.Cache_New

            Case "Path"
                Return PathCollection.GetInstance()
            Case "AlbumsObj"
                Return New AlbumsObj
            Case "HDAlbumsObj"
                Return New HDAlbumsObj
            Case "ChannelsObj"
                Return New ChannelsObj
            Case "HDChannelsObj"
                Return New HDChannelsObj
        End Select

        Return ""
    End Function
End Class
End Namespace
