' Writes progress as a whole-number percentage in plain text, taken from the first row ordered by
' ID as IndexPage times 100 divided by CountPage.
Imports System.Web
Imports Zenvanex.Web.AjaxPage
Imports Zenvanex.Web.Site
Imports Zenvanex.Web.Passport

Public Class jinDu
	Implements System.Web.IHttpHandler
	'处理进度表
	Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
		context.Response.ContentType = "text/plain"

		Dim kg As Integer = 1
		Dim yiceng As Integer = 1
		Dim dt As DataTable
		Dim pty As Zenvanex.BLL.Progress.Progress = Zenvanex.BLL.Progress.Provider.NewProgress()

		dt = Zenvanex.BLL.Progress.Provider.ProgressServ.SelectTop(1, "ID")
		kg = dt.Rows(0).Item("IndexPage")
		yiceng = dt.Rows(0).Item("CountPage")

		If yiceng = 0 Then
			context.Response.Write("0")
		Else
			' The / operator gives a Double that is rounded into the Integer, so 1 of 3 writes 33
			' and 2 of 3 writes 67.
			Dim bfb As Integer = kg * 100 / yiceng

			context.Response.Write(bfb.ToString())
		End If
	End Sub

	ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
		Get
			Return False
		End Get
	End Property

End Class
