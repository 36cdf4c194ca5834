Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports ZenvaNex
Imports System.Text
Imports Zenvanex.Analysis.DataBind
Imports System.Data

''' <summary>
''' Search 的摘要说明
''' </summary>
Public Class Search
    Inherits Zenvanex.Web.AjaxPage

    ''' <summary>
    ''' Builds a JSON-style array with one object per matching row from getDataString, then seven
    ''' single-field objects in this order: msg, searchType, q, page, pageSize, pageCount and
    ''' recordCount.
    ''' </summary>
    Protected Overrides Function GetResponseString() As String
        Dim msg As String = ""
        Dim isHD As Boolean = False

        Dim pageCount As Integer
        Dim resultCount As Integer
        Dim sb As StringBuilder


        ' Defaults to a media search. A non-empty searchType replaces the default after
        ' URL-decoding, and it is matched case-insensitively later.
        Dim type As String = "media"
        If Request IsNot Nothing And Request.Params("searchType") IsNot Nothing And Request.Params("searchType") <> "" Then
            type = Request.Params("searchType").ToString()
            type = Server.UrlDecode(type)
        End If
        Dim key As String = ""
        If Request.Params("q") IsNot Nothing Then
            key = Request.Params("q").ToString()
        End If

        Dim page As Integer = 1

        ' pageCount and resultCount start at 1 and 0. They are reported unchanged unless the
        ' search call overwrites them through getDataString's ByRef parameters.
        pageCount = 1

        Dim pageSize As Integer = 10

        Dim tempinfo As String
        resultCount = 0

        ' page and pageSize keep 1 and 10 unless the parameter passes IsNumeric.
        If Request.Params("page") IsNot Nothing AndAlso IsNumeric(Request.Params("page")) Then
            page = Request.Params("page")
        End If

        If Request.Params("pageSize") IsNot Nothing AndAlso IsNumeric(Request.Params("pageSize")) Then
            pageSize = Request.Params("pageSize")
        End If

        sb = New StringBuilder

        sb.Append("[")

        ' Row objects already end with commas, so the metadata objects follow them directly. An
        ' empty result adds nothing and sets msg instead.
        tempinfo = Me.getDataString(type, key, page, pageSize, pageCount, resultCount, msg)
        If tempinfo <> "" Then
            sb.Append(tempinfo)
        End If

        ' Each metadata object holds one field, so every Append call passes True as the
        ' first-field flag. Only the last object, recordCount, omits the trailing comma: two rows
        ' give [{row},{row},{msg},...,{recordCount}].
        sb.Append("{")
        Append(sb, "msg", msg, True)
        sb.Append("},")

        sb.Append("{")
        Append(sb, "searchType", type, True)
        sb.Append("},")

        sb.Append("{")
        Append(sb, "q", key, True)
        sb.Append("},")

        sb.Append("{")
        Append(sb, "page", page, True)
        sb.Append("},")

        sb.Append("{")
        Append(sb, "pageSize", pageSize, True)
        sb.Append("},")

        sb.Append("{")
        Append(sb, "pageCount", pageCount, True)
        sb.Append("},")

        sb.Append("{")
        Append(sb, "recordCount", resultCount, True)
        sb.Append("}")

        sb.Append("]")
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Runs the search for the chosen type and turns each row into an object string that ends in
    ''' '},'. pageCount, resultCount and msg are outputs for the caller's metadata.
    ''' </summary>
    Private Function getDataString(ByVal type As String, _
                                   ByVal val As String, _
                                   ByVal pageIndex As Integer, _
                                   ByVal pageSize As Integer, _
                                   ByRef pageCount As Integer, _
                                   ByRef resultCount As Integer, _
                                   ByRef msg As String) As String

        Dim sb As New System.Text.StringBuilder
        Dim dt As New DataTable
        ' An unrecognised type leaves dt as the empty table created above, so it falls through to
        ' the no-data message.
        Select Case type.ToLower()
            Case "hdmedia"
                dt = BLL.HDMedia.Provider.HDMedias.GetSearchMedias(val, pageIndex, pageSize, pageCount, resultCount)
            Case "media"
                dt = BLL.Media.Provider.Medias.GetSearchMedias(val, pageIndex, pageSize, pageCount, resultCount)
            Case "user"
                dt = BLL.User.Provider.Users.GetSearchUsers(val, pageIndex, pageSize, pageCount, resultCount)

        End Select

        If dt.Rows.Count = 0 Then
            msg = "没有找到相关数据!"
            Return ""
        End If

        ' PathUrl, and ImgUrl for media, are added after the provider's columns. They come last in
        ' column order, so each is filled in the same pass just before it is read.
        dt.Columns.Add("PathUrl", "".GetType())
        Select Case type.ToLower()
            Case "hdmedia", "media"
                dt.Columns.Add("ImgUrl", "".GetType())
                ' Only the columns named here are emitted, and they appear in the table's column
                ' order, not in this list's order.
                Dim fields() As String = "ID,Name,Detail,PathUrl,ImgUrl".Split(","c)
                For Each rows As DataRow In dt.Rows
                    sb.Append("{")
                    Dim i As Integer = 0
                    Dim first As Boolean = True
                    Dim str As String
                    Dim name As String

                    ' i tracks the column's ordinal, so rows(i) reads the cell of the current
                    ' column, including any value rewritten earlier in this iteration.
                    For Each column As DataColumn In dt.Columns
                        If column.ColumnName = "PathUrl" Then
                            Select Case type.ToLower()
                                Case "hdmedia"
                                    ' The boolean argument chooses between the HD and the standard
                                    ' media path. Images below use the same split.
                                    rows("PathUrl") = Output.Items.Cache_New.GetPagePath(rows("ID").ToString(), True)
                                Case "media"
                                    rows("PathUrl") = Output.Items.Cache_New.GetPagePath(rows("ID").ToString(), False)
                            End Select
                        End If

                        If column.ColumnName = "ImgUrl" Then
                            Select Case type.ToLower()
                                Case "hdmedia"
                                    rows("ImgUrl") = Output.Items.Cache_New.GetImgPath(rows("ID").ToString(), True)
                                Case "media"
                                    rows("ImgUrl") = Output.Items.Cache_New.GetImgPath(rows("ID").ToString(), False)
                            End Select
                        End If

                        If column.ColumnName = "Detail" Then
                            Select Case type.ToLower()
                                Case "media"
                                    ' For media only, quotes become single quotes, commas become
                                    ' full-width commas, and the text is cut to 10 characters: a
                                    ' 13-character 'abcdefghijklm' is stored as 'abcdefghij'. HD
                                    ' details are not truncated.
                                    str = rows("Detail").ToString().Replace("""", "'").Replace(",", "，")
                                    If str.Length > 10 Then
                                        rows("Detail") = str.Substring(0, 10)
                                    Else
                                        rows("Detail") = str
                                    End If
                            End Select
                        End If

                        If column.ColumnName = "Name" Then
                            Select Case type.ToLower()
                                Case "media"
                                    name = rows("Name").ToString().Replace("""", "'").Replace(",", "，")
                                    If name.Length > 10 Then
                                        rows("Name") = name.Substring(0, 10)
                                    Else
                                        rows("Name") = name
                                    End If
                            End Select
                        End If

                        If fields.Contains(column.ColumnName) Then
                            ' The quote and comma replacement runs on every emitted cell, so HD
                            ' media rows get it too, even though they skip truncation.
                            Append(sb, column.ColumnName, rows(i).ToString().Replace("""", "'").Replace(",", "，"), first)
                            first = False
                        End If

                        i = i + 1
                    Next
                    sb.Append("},")
                Next
            Case "user"
                Dim fields() As String = "ID,UserName,Nick,Province,City,ImageUrl,PathUrl".Split(","c)
                For Each rows As DataRow In dt.Rows
                    sb.Append("{")
                    Dim i As Integer = 0
                    Dim first As Boolean = True
                    For Each column As DataColumn In dt.Columns
                        If column.ColumnName = "PathUrl" Then
                            ' The profile link is the member-centre path with the UserName cell
                            ' appended as a query value.
                            rows("PathUrl") = Zenvanex.Analysis.DataBind.Items.PathCollection.MemberCenter + "?UserName=" + rows("UserName").ToString()
                        End If

                        If fields.Contains(column.ColumnName) Then
                            ' An empty ImageUrl is replaced with the default avatar before the
                            ' cell is written.
                            If column.ColumnName = "ImageUrl" AndAlso ZenvaNex.String.IsNullOrEmpty(rows("ImageUrl").ToString()) Then
                                rows("ImageUrl") = "/html/Skins/default/images/avatar.gif"
                            End If
                            ' Unlike the media branch, user cells go to Append as the raw cell
                            ' object, without quote or comma replacement.
                            Append(sb, column.ColumnName, rows(i), first)
                            first = False
                        End If

                        i = i + 1
                    Next
                    sb.Append("},")
                Next
        End Select

        Return sb.ToString()
    End Function

End Class
