' Serves paging data for the media of one album as plain text: the id parameter selects the album
' through an AlbumID filter, type picks regular media ("media") or HD media (any other value), and
' action picks between a page count and a JSON page, both at 16 items per page.
Imports System.Web

Public Class AmlPage
    Implements System.Web.IHttpHandler

    Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        context.Response.ContentType = "text/plain"
        Dim action As String
        Dim ID As Guid
        ' A non-empty id must be a GUID string, because the Guid constructor throws on any other
        ' format.
        If context.Request("id").ToString.Length > 1 Or context.Request("id").ToString <> "" Then
            ID = New Guid(context.Request("id").ToString)

        End If
        ' This single-condition filter list is passed to both the count query and the page query.
        Dim WhereList As New ArrayList
        WhereList.Add(New Zenvanex.DAL.SqlWhereParam("AlbumID", ID, Zenvanex.DAL.SqlWhereType.LogicEqual, Zenvanex.DAL.LogicType.And))
        Dim _type As String = context.Request("type").ToString
        action = context.Request("action")
        Select Case action
            Case "GetPageCount"
                Dim pageCount As Integer
                If _type = "media" Then
                    pageCount = Zenvanex.BLL.Media.Provider.Medias.GetPageCount(16, WhereList)
                Else
                    pageCount = Zenvanex.BLL.HDMedia.Provider.HDMedias.GetPageCount(16, WhereList)
                End If
                context.Response.Write(pageCount)
            Case "GetPageData"
                Dim PageNo As Integer = Convert.ToInt32(context.Request("PageNo"))
                Dim oder As String = context.Request("oder")
                ' The sort column must look like an identifier; otherwise it is blanked and only "
                ' DESC" reaches the provider.
                If oder Is Nothing OrElse Not System.Text.RegularExpressions.Regex.IsMatch(oder, "^[A-Za-z_][A-Za-z0-9_]*$") Then oder = ""

                Dim dt As New DataTable
                Dim _counts As Integer
                If _type = "media" Then
                    dt = Zenvanex.BLL.Media.Provider.Medias.GetPageInstanceByWhereList(PageNo, 16, _counts, WhereList, oder & " DESC")
                Else
                    dt = Zenvanex.BLL.HDMedia.Provider.HDMedias.GetPageInstanceByWhereList(PageNo, 16, _counts, WhereList, oder & " DESC")
                End If
                context.Response.Write(DataTable2Json(dt))

        End Select
    End Sub
    ''' <summary>
    ''' Writes Name, UploadDate, TotalView and PointCount as string values for each row; Name keeps
    ''' its full length, with double quotes turned into apostrophes before JavaScript escaping.
    ''' </summary>
    Function DataTable2Json(ByVal dt As DataTable) As String
        Dim sb As New System.Text.StringBuilder
        sb.Append("[")
        For i As Integer = 0 To dt.Rows.Count - 1

            sb.Append("{")

            sb.Append("""")
            sb.Append(dt.Columns("Name").ColumnName)
            sb.Append(""":""")
            sb.Append(HttpUtility.JavaScriptStringEncode(dt.Rows(i).Item("Name").ToString.Replace("""", "'")))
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
            ' The comma and quote appended after PointCount are both removed here, so the last
            ' value ends with one closing quote before the brace.
            sb.Remove(sb.Length - 2, 2)
            sb.Append("},")
        Next
        ' Drops the comma after the last object; with no rows the result is "[]".
        If dt.Rows.Count > 0 Then sb.Remove(sb.Length - 1, 1)
        sb.Append("]")
        Dim Json As String = sb.ToString()
        Return Json
    End Function

    ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            Return False
        End Get
    End Property

End Class
