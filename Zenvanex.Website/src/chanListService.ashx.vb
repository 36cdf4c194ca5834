' Serves one channel's media list as plain text, with the id parameter turned into a ChannelID
' filter that both actions share. GetPageCount writes the number of 16-item pages. GetPageData
' fetches one page sorted descending by the requested column and turns it into JSON through
' DataTable2Json, which links each row to getImgUrl and GetPagePath.
Imports System.Web
Imports Zenvanex.BLL.Media
Imports Zenvanex.DAL
Imports System.Data
Public Class ChanListPage
    Implements System.Web.IHttpHandler

    Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        context.Response.ContentType = "text/plain"
        Dim action As String
        Dim chanId As Guid
        Dim type As String
        Dim wList As ArrayList
        ' Only a non-empty id is parsed; an empty one leaves chanId as Guid.Empty, and text that
        ' is not a GUID makes the constructor throw FormatException.
        If (context.Request("id").ToString.Length > 1) Or (context.Request("id").ToString <> "") Then

            chanId = New Guid(context.Request("id").ToString)
        End If
        wList = New ArrayList
        wList.Add(New SqlWhereParam("ChannelID", chanId, SqlWhereType.Equal, LogicType.None))

        type = context.Request("type").ToString

        action = context.Request("action")

        If (action = "GetPageCount") Then
            ' 16 is the page size and must match the 16 passed to the page fetch below, so that
            ' counts and pages line up.
            Dim pageCount As Integer = Zenvanex.BLL.Media.Provider.Medias.GetPageCount(16, wList)
            context.Response.Write(pageCount)
            Return
        End If
        If (action = "GetPageData") Then

            ' Convert.ToInt32 turns a missing PageNo into 0 and throws FormatException on
            ' non-numeric text.
            Dim PageNo As Integer = Convert.ToInt32(context.Request("PageNo"))
            Dim oder As String = context.Request("oder")
            ' oder is placed into the sort text, so a supplied value must be all word characters;
            ' for example, Name gives Name DESC, while Name;x falls back to ID DESC.
            If oder IsNot Nothing AndAlso Not System.Text.RegularExpressions.Regex.IsMatch(oder, "^\w+$") Then
                oder = "ID"
            End If
            Dim dt As New DataTable

            dt = Zenvanex.BLL.Media.Provider.Medias.GetPageInstanceByWhereList(PageNo, 16, 0, wList, oder + " DESC")

            context.Response.Write(DataTable2Json(dt))
            Return
        End If
    End Sub

    ''' <summary>
    ''' The table must contain the Name, UploadDate, TotalView, PointCount, ImageUrl and ID columns,
    ''' because key names are read from dt.Columns and a missing name makes that lookup return
    ''' Nothing.
    ''' </summary>
    Function DataTable2Json(ByVal dt As DataTable) As String

        Dim jsonBuilder As New System.Text.StringBuilder()

        jsonBuilder.Append("[")
        For i = 0 To dt.Rows.Count - 1

            jsonBuilder.Append("{")
            jsonBuilder.Append("""")
            jsonBuilder.Append(dt.Columns("Name").ColumnName)
            jsonBuilder.Append(""":""")
            ' Only Name is escaped: it is cut to 10 characters, its double quotes become single
            ' quotes, and JavaScriptStringEncode handles the rest; the other values are written as
            ' raw ToString text.
            If dt.Rows(i)("Name").ToString.Length > 10 Then
                jsonBuilder.Append(HttpUtility.JavaScriptStringEncode(dt.Rows(i)("Name").ToString.Substring(0, 10).Replace("""", "'")))
            Else
                jsonBuilder.Append(HttpUtility.JavaScriptStringEncode(dt.Rows(i)("Name").ToString.Replace("""", "'")))
            End If
            jsonBuilder.Append(""",")

            jsonBuilder.Append("""")
            jsonBuilder.Append(dt.Columns("UploadDate").ColumnName)
            jsonBuilder.Append(""":""")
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
            ' The ImageUrl value comes from getImgUrl for the row's ID, not from the ImageUrl
            ' column.
            jsonBuilder.Append(getImgUrl(False, dt.Rows(i)("ID").ToString()))
            jsonBuilder.Append(""",")

            jsonBuilder.Append("""")
            jsonBuilder.Append("player")
            jsonBuilder.Append(""":""")
            jsonBuilder.Append(GetPagePath(dt.Rows(i)("ID").ToString()))
            jsonBuilder.Append("""")
            ' Two closing quotes are appended and Remove then drops one, so the player value ends
            ' with a single quote before the brace.
            jsonBuilder.Append("""")

            jsonBuilder.Remove(jsonBuilder.Length - 1, 1)
            jsonBuilder.Append("},")
        Next
        ' Strips the comma after the last object; with no rows nothing is removed and the result
        ' is [].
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
        If strImgPath Is Nothing Then
            strImgPath = ""
        End If
        Return strImgPath
    End Function

    ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Joins HtmlPath, the upload-date folder formatted by PlayerFolderFormat, a slash, Player_ or
    ''' HDPlayer_ plus the id, and Extension; id abc gives HtmlPath + folder + /Player_abc +
    ''' Extension.
    ''' </summary>
    Public Shared Function GetPagePath(ByVal id As String, Optional ByVal isHD As Boolean = False) As String

        ' 作为前端播放器等访问当前作品使用, 如果需要访问其他作品修改其中文件名方法的参数即可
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
