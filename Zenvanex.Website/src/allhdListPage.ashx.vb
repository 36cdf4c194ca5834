' Answers paging requests for HD media as plain text, choosing the work by the action parameter:
' GetPageCount writes the number of 12-item pages, and GetPageData fetches one page sorted
' descending and serialises it. DataTable2Json builds each row by hand and calls getImgUrl and
' GetPagePath per row to add the thumbnail URL and the generated player page path.
Imports System.Web
Imports System.Web.Services
Imports System.Data
Imports System.Text

Public Class allhdListPage
    Implements System.Web.IHttpHandler

    Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        context.Response.ContentType = "text/plain"
        Dim action As String = context.Request("action")
        Select Case action
            Case "GetPageCount"
                Dim pageCount As Integer
                pageCount = BLL.HDMedia.Provider.HDMedias.GetPageCount(12, Nothing)
                context.Response.Write(pageCount)
            Case "GetPageData"
                Dim PageNo As Integer = Convert.ToInt32(context.Request("PageNo"))
                Dim oder As String = context.Request("oder")
                ' Only a plain identifier such as "TotalView" passes as the sort column; anything
                ' else is blanked, so the provider receives just " DESC".
                If oder Is Nothing OrElse Not System.Text.RegularExpressions.Regex.IsMatch(oder, "^[A-Za-z_][A-Za-z0-9_]*$") Then oder = ""

                Dim dt As New DataTable
                Dim _counts As Integer
                Dim _type As String = context.Request("type")

                dt = BLL.HDMedia.Provider.HDMedias.GetPageInstance(PageNo, 12, _counts, oder & " DESC")

                context.Response.Write(DataTable2Json(dt))

        End Select
    End Sub
    ''' <summary>
    ''' Keys come from the column names and every value is written as a string; only Name is
    ''' escaped, and the other values are appended as their ToString text.
    ''' </summary>
    Function DataTable2Json(ByVal dt As DataTable) As String
        Dim sb As New StringBuilder
        sb.Append("[")
        For i As Integer = 0 To dt.Rows.Count - 1

            sb.Append("{")

            sb.Append("""")
            sb.Append(dt.Columns("Name").ColumnName)
            sb.Append(""":""")
            ' Name is cut to its first 10 characters, so "ABCDEFGHIJKL" becomes "ABCDEFGHIJ", and
            ' double quotes become apostrophes before JavaScript escaping.
            If (dt.Rows(i).Item("Name").ToString.Length > 10) Then
                sb.Append(HttpUtility.JavaScriptStringEncode(dt.Rows(i).Item("Name").ToString.Substring(0, 10).Replace("""", "'")))
            Else
                sb.Append(HttpUtility.JavaScriptStringEncode(dt.Rows(i).Item("Name").ToString.Replace("""", "'")))
            End If
            sb.Append(""",")
            sb.Append("""")
            sb.Append(dt.Columns("UploadDate").ColumnName)
            sb.Append(""":""")
            sb.Append(dt.Rows(i).Item("UploadDate").ToString)
            sb.Append(""",")
            sb.Append("""")
            sb.Append(dt.Columns("TotalView").ColumnName)
            sb.Append(""":""")
            sb.Append(dt.Rows(i).Item("TotalView").ToString)
            sb.Append(""",")
            sb.Append("""")
            sb.Append(dt.Columns("PointCount").ColumnName)
            sb.Append(""":""")
            sb.Append(dt.Rows(i).Item("PointCount").ToString)
            sb.Append(""",")
            sb.Append("""")
            sb.Append(dt.Columns("ImageUrl").ColumnName)
            sb.Append(""":""")
            sb.Append(getImgUrl(True, dt.Rows(i).Item("ID").ToString))
            sb.Append(""",")
            sb.Append("""")
            sb.Append("player")
            sb.Append(""":""")
            sb.Append(GetPagePath(dt.Rows(i).Item("ID").ToString, True))
            ' Two closing quotes are appended and the Remove below drops one, leaving the player
            ' value closed by a single quote before the brace.
            sb.Append("""")
            sb.Append("""")

            sb.Remove(sb.Length - 1, 1)
            sb.Append("},")
        Next
        ' Strips the comma after the last object; an empty table skips this and yields "[]".
        If dt.Rows.Count > 0 Then sb.Remove(sb.Length - 1, 1)
        sb.Append("]")
        Dim Json As String = sb.ToString()
        Return Json
    End Function

    ''' <summary>
    ''' ishd picks the HD or the regular media provider; a missing URL is turned into an empty
    ''' string, so it is written as an empty value.
    ''' </summary>
    Function getImgUrl(ByVal ishd As Boolean, ByVal id As String) As String
        Dim imgUrl As String
        If ishd Then
            imgUrl = BLL.HDMedia.Provider.HDMedias.GetImgUrl(id)
        Else
            imgUrl = BLL.Media.Provider.Medias.GetImgUrl(id)
        End If
        If imgUrl Is Nothing Then imgUrl = ""
        Return imgUrl
    End Function
    ''' <summary>
    ''' Joins HtmlPath, the media's upload date in PlayerFolderFormat, "/", the HDPlayer_ or Player_
    ''' prefix with the id, and Extension; with HtmlPath "h/", folder "f", id "7" and Extension
    ''' ".htm" the HD path is "h/f/HDPlayer_7.htm". A null or empty id returns an empty string.
    ''' </summary>
    Shared Function GetPagePath(ByVal id As String, Optional ByVal isHD As Boolean = False) As String
        If id Is Nothing Or id = "" Then Return ""

        Dim CacheConfig As Zenvanex.Analysis.DataBind.CachableConfig
        Dim path As String = ""
        Dim filename As String = ""
        If isHD Then
            CacheConfig = Analysis.DataBind.CachableConfigs.GetInstance.GetConfigByKey("hdplayer")
            path = CacheConfig.HtmlPath & BLL.HDMedia.Provider.HDMedias.GetUploadDateByID(id.ToString, CacheConfig.PlayerFolderFormat)
            filename = "HDPlayer_" & id.ToString
        Else
            CacheConfig = Analysis.DataBind.CachableConfigs.GetInstance.GetConfigByKey("player")
            path = CacheConfig.HtmlPath & BLL.Media.Provider.Medias.GetUploadDateByID(id.ToString, CacheConfig.PlayerFolderFormat)
            filename = "Player_" & id.ToString
        End If

        path &= "/" & filename & CacheConfig.Extension

        Return path
    End Function

    ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            Return False
        End Get
    End Property

End Class
