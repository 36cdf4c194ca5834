' Returns one page of comments for a player or HD player media item as a JSON array. getDataString
' builds the comment objects, each ending in a comma. GetResponseString then appends seven
' single-field objects: msg, type, id, page, pageSize, pageCount and recordCount. Comments are
' filtered by the IsHd flag plus an ArticleID read from the media row's ID2 field.
Imports Ajax
Imports Zenvanex.Web
Imports Zenvanex.Web.AjaxPage
Imports Zenvanex.BLL.Media
Imports Zenvanex.DAL
Imports System.Data
Imports Zenvanex.BLL.User
Imports System.Text

Public Class CommentHandler
	Inherits AjaxPage

	Protected Overrides Function GetResponseString() As String
		Dim msg As String = ""
		Dim getTf As Boolean = False
		Dim types As String = "type"
		' A missing or empty type leaves the literal text type, which matches neither case in
		' getDataString, so no filter is added.
		If Not Me.Request Is Nothing And Not Me.Request.Params("type") Is Nothing And Me.Request.Params("type") <> "" Then
			types = Me.Request.Params("type").ToString()
		End If
		Dim vals As String = ""
		If Not Me.Request.Params("id") Is Nothing Then
			vals = Me.Request.Params("id").ToString()
		End If
		Dim pageCount As Integer = 1
		Dim pageindex As Integer = 1
		Dim pageSize As Integer = 10
		Dim recordCount As Integer = 0
		' page and pageSize are taken only when numeric; otherwise they stay 1 and 10.
		If Not Me.Request.Params("page") Is Nothing AndAlso IsNumeric(Me.Request.Params("page")) Then
			pageindex = CInt(Me.Request.Params("page"))
		End If
		If Not Me.Request.Params("pageSize") Is Nothing AndAlso IsNumeric(Me.Request.Params("pageSize")) Then
			pageSize = CInt(Me.Request.Params("pageSize"))
		End If
		Dim sb As New StringBuilder
		sb.Append("[")
		Dim htmlstr As String = getDataString(types, vals, pageindex, pageSize, pageCount, recordCount, msg)
		If htmlstr <> "" Then
			sb.Append(htmlstr)
		End If
		' No comma is written before this object because every comment object from getDataString
		' already ends with one.
		sb.Append("{")
		Append(sb, "msg", msg, True)
		sb.Append("},")
		sb.Append("{")
		Append(sb, "type", types, True)
		sb.Append("},")
		sb.Append("{")
		Append(sb, "id", vals, True)
		sb.Append("},")
		sb.Append("{")
		Append(sb, "page", pageindex, True)
		sb.Append("},")
		sb.Append("{")
		Append(sb, "pageSize", pageSize, True)
		sb.Append("},")
		sb.Append("{")
		Append(sb, "pageCount", pageCount, True)
		sb.Append("},")
		sb.Append("{")
		Append(sb, "recordCount", recordCount, True)
		sb.Append("}")
		sb.Append("]")
		Return sb.ToString()
	End Function

	Private Function getDataString(ByVal type As String, ByVal val As String, ByVal pageIndex As Integer, ByVal pageSize As Integer, ByRef pageCount As Integer, ByRef recordCount As Integer, ByRef msg As String) As String
		Dim sb As New Text.StringBuilder
		Dim wList As New ArrayList
		Dim rowList As New ArrayList
		rowList.Add(New SqlWhereParam("ID", val, SqlWhereType.Equal, LogicType.None))
		Select Case type.ToLower
			Case "player"
				wList.Add(New SqlWhereParam("IsHd", 0, SqlWhereType.Equal, LogicType.None))
				' Looks up ID2 of the media row whose ID equals val, then keeps comments whose
				' ArticleID equals that value.
				wList.Add(New SqlWhereParam("ArticleID", Zenvanex.BLL.Media.Provider.Medias.ScalarFieldValue(rowList, "ID2", ""), SqlWhereType.Equal, LogicType.And))
			Case "hdplayer"
				wList.Add(New SqlWhereParam("IsHd", 1, SqlWhereType.Equal, LogicType.None))
				wList.Add(New SqlWhereParam("ArticleID", Zenvanex.BLL.HDMedia.Provider.HDMedias.ScalarFieldValue(rowList, "ID2", ""), SqlWhereType.Equal, LogicType.And))
		End Select

		Dim data As DataTable = Zenvanex.BLL.Comment.Provider.Comments.GetPageInstanceByWhereList(pageIndex, pageSize, pageCount, wList, "CreationDate DESC")
		' With no comments, msg carries the empty notice and recordCount stays 0 because GetCount
		' is not reached.
		If data.Rows.Count = 0 Then
			msg = "暂无评论!"
			Return ""
		End If
		Dim columns As New ArrayList(New String() {"UserName", "Context", "CreationDate", "ImageUrl"})
		Dim IsFirstItemInRow As Boolean = True
		For Each row As DataRow In data.Rows
			sb.Append("{")
			IsFirstItemInRow = True
			Dim i As Integer = 0
			For Each column As DataColumn In data.Columns
				If columns.Contains(column.ColumnName) Then
					' i counts columns, so row(i) is the current column's value; only the four
					' listed columns are written, in table column order.
					Append(sb, column.ColumnName, row(i), IsFirstItemInRow)
					IsFirstItemInRow = False
					If column.ColumnName = "UserName" Then
						Dim userImg As String = Zenvanex.BLL.User.Provider.Users.GetUserImgPathByUserName(row(i).ToString)
						If ZenvaNex.String.IsNullOrEmpty(userImg) Then
							userImg = "/html/Skins/default/images/avatar.gif"
						End If
						' Each UserName is followed by that user's avatar path, or by the default
						' avatar when the path is null or empty.
						Append(sb, "ImageUrl", userImg, IsFirstItemInRow)
					End If
				End If
				i += 1
			Next
			sb.Append("},")
		Next
		recordCount = Zenvanex.BLL.Comment.Provider.Comments.GetCount(wList)

		Return sb.ToString
	End Function

	''' <summary>
	''' Works on URL-decoded text, replacing each bracketed expression name with an image tag
	''' numbered by the name's position in the list, then URL-encodes the trimmed result; for
	''' example, [微笑] is second and becomes expression_1.gif.
	''' </summary>
	Private Function AnalysisImage(ByVal content As String) As String
		Dim expressiontext As String = "眨眼,微笑,大笑,顽皮,绅士,怒火,抓狂,不屑,大哭,做贼心虚,晕,无语,瞌睡,害羞,惊,哈哈大笑,色,酷,骷髅,囧"
		Dim expressions As String() = expressiontext.Split(","c)
		Dim sourceStr As String
		Dim destStr As String
		content = Server.UrlDecode(content)
		For i As Integer = 0 To expressions.Length - 1
			sourceStr = "[" & expressions(i) & "]"
			destStr = "<img src=""/html/Skins/default/images/expression_" & i.ToString() & ".gif"" width=""20"" height=""20"" alt=""" & expressions(i) & """ />"
			content = content.Replace(sourceStr, destStr)
		Next

		content = Server.UrlEncode(content.Trim())
		Return content
	End Function
End Class
