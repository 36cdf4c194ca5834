' Serves the whole media list as plain text, with no channel filter. The action parameter picks
' GetPageCount, which writes the number of 16-item pages, or GetPageData, which fetches one page
' sorted descending by the requested column and writes it as JSON through DataTable2Json. Each
' JSON object gets its thumbnail from getImgUrl and its player page path from GetPagePath; any
' other action writes nothing.
Imports System.Web
Imports Zenvanex.BLL.Media
Imports Zenvanex.DAL
Imports System.Data
Public Class PageService
    Implements System.Web.IHttpHandler

    Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        context.Response.ContentType = "text/plain"
        Dim action As String = context.Request("action")
        If (action = "GetPageCount") Then
            ' Nothing as the filter list counts all media; the 16 must match the page size used by
            ' GetPageData.
            Dim pageCount As Integer = Zenvanex.BLL.Media.Provider.Medias.GetPageCount(16, Nothing)
            context.Response.Write(pageCount)
            Return
        End If
        If (action = "GetPageData") Then
            ' A missing PageNo converts to 0, and non-numeric text makes Convert.ToInt32 throw
            ' FormatException.
            Dim pageNo As Integer = Convert.ToInt32(context.Request("PageNo"))
            Dim oder As String = context.Request("oder")
            ' oder is inserted into the sort text, so it may only contain word characters.
            ' Anything else, or a missing value, falls back to ID.
            If oder Is Nothing OrElse Not System.Text.RegularExpressions.Regex.IsMatch(oder, "^\w+$") Then
                oder = "ID"
            End If
            Dim dt As New DataTable
            Dim type As String = context.Request("type")
            ' The sort text is the checked column plus DESC, such as TotalView DESC.
            dt = Zenvanex.BLL.Media.Provider.Medias.GetPageInstance(pageNo, 16, 0, oder + " DESC")
            context.Response.Write(DataTable2Json(dt))
            Return
        End If
    End Sub

    ''' <summary>
    ''' Builds each object by hand with keys Name, UploadDate, TotalView, PointCount, ImageUrl and
    ''' player; the first five names are read from dt.Columns, so the table must have those columns
    ''' plus ID.
    ''' </summary>
    Function DataTable2Json(ByVal dt As DataTable) As String

        Dim jsonBuilder As New System.Text.StringBuilder()

        jsonBuilder.Append("[")
        For i = 0 To dt.Rows.Count - 1


            jsonBuilder.Append("{")
            jsonBuilder.Append("""")
            jsonBuilder.Append(dt.Columns("Name").ColumnName)
            jsonBuilder.Append(""":""")
            ' Names are cut to their first 10 characters. Double quotes become single quotes so
            ' they cannot end the JSON string early. Backslashes and control characters are escaped.
            If dt.Rows(i)("Name").ToString.Length > 10 Then
                jsonBuilder.Append(HttpUtility.JavaScriptStringEncode(dt.Rows(i)("Name").ToString.Substring(0, 10).Replace("""", "'")))
            Else
                jsonBuilder.Append(HttpUtility.JavaScriptStringEncode(dt.Rows(i)("Name").ToString.Replace("""", "'")))
            End If
            jsonBuilder.Append(""",")

            jsonBuilder.Append("""")
            jsonBuilder.Append(dt.Columns("UploadDate").ColumnName)
            jsonBuilder.Append(""":""")
            ' UploadDate, TotalView and PointCount are written as raw ToString text without
            ' escaping.
            jsonBuilder.Append(dt.Rows(i)("UploadDate").ToString())
            jsonBuilder.Append(""",")

            jsonBuilder.Append("""")
            jsonBuilder.Append(dt.Columns("TotalView").ColumnName)
            jsonBuilder.Append(""":""")
            jsonBuilder.Append(dt.Rows(i)("TotalView").ToString())
            jsonBuilder.Append(""",")

            jsonBuilder.Append("""")
            jsonBuilder.Append(dt.Columns("PointCount").ColumnName)
            jsonBuilder.Append(""":""")
            jsonBuilder.Append(dt.Rows(i)("PointCount").ToString())
            jsonBuilder.Append(""",")

            jsonBuilder.Append("""")
            jsonBuilder.Append(dt.Columns("ImageUrl").ColumnName)
            jsonBuilder.Append(""":""")
            ' ImageUrl takes getImgUrl's path for the row's ID rather than the column's own value.
            jsonBuilder.Append(getImgUrl(False, dt.Rows(i)("ID").ToString()))
            jsonBuilder.Append(""",")

            jsonBuilder.Append("""")
            jsonBuilder.Append("player")
            jsonBuilder.Append(""":""")
            jsonBuilder.Append(GetPagePath(dt.Rows(i)("ID").ToString()))
            jsonBuilder.Append("""")
            ' The second quote is removed by the next line, so the player value closes with one
            ' quote.
            jsonBuilder.Append("""")

            jsonBuilder.Remove(jsonBuilder.Length - 1, 1)
            jsonBuilder.Append("},")
        Next
        ' Removes the comma after the last object; an empty table gives [].
        If dt.Rows.Count > 0 Then
            jsonBuilder.Remove(jsonBuilder.Length - 1, 1)
        End If
        jsonBuilder.Append("]")

        Dim JsonString As String

        JsonString = jsonBuilder.ToString()
        Return JsonString
    End Function

    Public Function getImgUrl(ByVal ishd As Boolean, ByVal id As String) As String
        Dim strImgPath As String
        If ishd = True Then
            strImgPath = Zenvanex.BLL.HDMedia.Provider.HDMedias.GetImgUrl(id)
        Else
            strImgPath = Zenvanex.BLL.Media.Provider.Medias.GetImgUrl(id)
        End If
        ' A Nothing path from the media layer becomes an empty string.
        If strImgPath Is Nothing Then

            strImgPath = ""
        End If
        Return strImgPath
    End Function

    ''' <summary>
    ''' False tells ASP.NET not to reuse one handler instance across requests.
    ''' </summary>
    ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' For a non-empty id, joins HtmlPath, the upload-date folder formatted by PlayerFolderFormat,
    ''' a slash, Player_ or HDPlayer_ plus the id, and Extension; isHD picks the hdplayer or player
    ''' config.
    ''' </summary>
    Public Shared Function GetPagePath(ByVal id As String, Optional ByVal isHD As Boolean = False) As String
        If (id Is Nothing) Or "" = id Then
            Return ""
        End If
        Dim i As Zenvanex.Analysis.DataBind.CachableConfig
        Dim strDir As String = ""
        Dim strFileName As String = ""
        If isHD Then
            i = Zenvanex.Analysis.DataBind.CachableConfigs.GetInstance.GetConfigByKey("hdplayer")
            strDir = i.HtmlPath & Zenvanex.BLL.HDMedia.Provider.HDMedias.GetUploadDateByID(id.ToString, i.PlayerFolderFormat)
            strFileName = "HDPlayer_" & id.ToString
        Else
            i = Zenvanex.Analysis.DataBind.CachableConfigs.GetInstance.GetConfigByKey("player")
            strDir = i.HtmlPath & Zenvanex.BLL.Media.Provider.Medias.GetUploadDateByID(id.ToString, i.PlayerFolderFormat)
            strFileName = "Player_" & id.ToString
        End If
        strDir = strDir & "/" & strFileName & i.Extension
        Return strDir
    End Function

End Class
