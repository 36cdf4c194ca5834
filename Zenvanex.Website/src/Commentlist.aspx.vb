' Lists comments one page at a time in Repeater1 and lets client script approve, unapprove or
' delete them through Ajax methods. DataBind reads the page number and filter mode from the query
' string, builds a where list with getWhereList and asks Provider.Comments for one page sorted
' newest first, keeping the table in DT_Data. Repeater1_ItemDataBound then reads the same DT_Data
' rows to set up each review link. The three filter buttons only redirect back to this page with
' new query values, so every filter change arrives as a fresh GET that DataBind handles.
Imports System.Web.UI.WebControls
Imports Zenvanex.Web
Imports ZenvaNex
Imports Zenvanex.BLL
Imports Zenvanex.DAL
Imports Zenvanex.BLL.Comment
Imports Provider = Zenvanex.BLL.Comment.Provider
Imports Ajax
Public Partial Class CommentList
    Inherits Zenvanex.Web.ManagePage
    ''' <summary>
    ''' Filter mode taken from the "sele" query value: 0 shows all, 1 filters on IsHd, 2 shows
    ''' unapproved comments; it lasts only for the current request.
    ''' </summary>
    Private selectStatic As Integer = 0
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Registering the page type lets client script call the AjaxMethod functions below.
        Ajax.Utility.RegisterTypeForAjax(GetType(CommentList))
        If Not Me.Page.IsPostBack Then
            ' Binding happens only on the first GET; the filter buttons redirect instead of
            ' rebinding on postback.
            Me.DataBind()
        End If

    End Sub
    ''' <summary>
    ''' 总数据绑定
    ''' </summary>
    Private Sub DataBind()
        ' The pager writes its links with the same "page" key that is read back just below.
        Page2._urlPageIndexName = "page"
        Page2._pageSize = Me.PageSize

        Dim _wherelist As New ArrayList
        If Common.q("page").Length > 0 Then
            ' CInt throws on a page value that is not numeric.
            Me.CurrentPage = CInt(Common.q("page"))
        End If
        If Common.q("sele").Length > 0 Then
            selectStatic = CInt(Common.q("sele"))
        Else
            selectStatic = 0
        End If
        Select Case selectStatic
            Case 0
                _wherelist = New ArrayList
            Case 1
                ' With sele=1 but no IsHd value, the empty list from above stays, so all comments
                ' are shown.
                If Common.q("IsHd").Length > 0 Then
                    Dim ishd As String = Common.q("IsHd")
                    _wherelist = getWhereList(selectStatic, ishd)
                End If

            Case 2
                _wherelist = getWhereList(selectStatic, Nothing)
        End Select
        ' Example: sele=2 gives one condition, IsApproved = False, so only unapproved comments
        ' come back, newest first; PageCount is read after this call to size the pager.
        DT_Data = Provider.Comments.GetPageInstanceByWhereList(Me.CurrentPage, Me.PageSize, Me.PageCount, _wherelist, "CreationDate DESC")
        Page2.PageCount = Me.PageCount
        Me.Repeater1.DataSource = DT_Data
        Me.Repeater1.DataBind()
    End Sub

    ''' <summary>
    ''' 删除一条评论
    ''' </summary>
    <AjaxMethod()> _
    Public Function DelComment(ByVal commentID As String) As Boolean
        ' Nothing or an empty ID returns False before any delete; a string that is not a GUID
        ' makes the Guid constructor throw.
        If commentID Is Nothing Or commentID = "" Then
            Return False
        End If
        Dim C_Comment As BLL.Comment.Comment = Provider.NewComment()
        C_Comment.ID = New Guid(commentID)
        Provider.Comments.Data = C_Comment
        Return Provider.Comments.DeleteInstance(True)
    End Function


    ''' <summary>
    ''' 删除多条评论
    ''' </summary>
    <AjaxMethod()> _
    Public Function DelComments(ByVal commentIDs As String()) As Boolean
        If commentIDs Is Nothing OrElse commentIDs.Length = 0 Then
            Return False
        End If
        Dim C_Comment As BLL.Comment.Comment = Provider.NewComment()
        ' As in DelComment, a fresh comment object is set as Data first; the rows to delete come
        ' from the where list built from the IDs under the "ID" column.
        Provider.Comments.Data = C_Comment
        Return Provider.Comments.DeletesIntance(ConvertWhereListByStrings(commentIDs, "ID"), True)
    End Function

    ''' <summary>
    ''' 评论权限
    ''' </summary>
    <AjaxMethod()> _
    Public Function AuthentComment(ByVal commentID As String, ByVal lock As Boolean) As Boolean
        If commentID Is Nothing Or commentID = "" Then
            Return False
        End If
        ' lock is passed on unchanged; the review links send false for approved rows and true for
        ' the rest.
        Return Provider.Comments.AuthentComment(commentID, lock)
    End Function

    ''' <summary>
    ''' 查看全部评论
    ''' </summary>
    Protected Sub LBAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LBAll.Click
        selectStatic = 0
        ' The mode travels in the URL because the field is not kept across the redirect.
        Response.Redirect("/Management/Comment/CommentList.aspx?sele=" & selectStatic)
    End Sub
    ''' <summary>
    ''' 查看未审核
    ''' </summary>
    Protected Sub LBNotHd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LBNotHd.Click
        selectStatic = 1
        Me.Response.Redirect("/Management/Comment/CommentList.aspx?sele=" & selectStatic & "&IsHd=false")
    End Sub
    ''' <summary>
    ''' 查看审核通过
    ''' </summary>
    Protected Sub LBIsHd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LBIsHd.Click
        selectStatic = 1
        Me.Response.Redirect("/Management/Comment/CommentList.aspx?sele=" & selectStatic & "&IsHd=true")
    End Sub
    Protected Sub Repeater1_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles Repeater1.ItemDataBound
        If (e.Item.ItemType = ListItemType.Item _
                    Or e.Item.ItemType = ListItemType.AlternatingItem) Then
            If e.Item.ItemIndex >= 0 Then
                ' Rows are matched by ItemIndex, so this relies on DT_Data being the same table,
                ' in the same order, that DataBind gave to Repeater1.
                Dim boolCol As Boolean = CBool(DT_Data.Rows(e.Item.ItemIndex)("IsApproved"))

                Dim hyper As HyperLink = CType(e.Item.FindControl("hlReView"), HyperLink)
                ' Approved rows get the undo link calling reviewComment with false; other rows get
                ' the approve link with true.
                If boolCol Then
                    hyper.Text = "反审"
                    hyper.Attributes.Add("OnClick", "reviewComment('" & DT_Data.Rows(e.Item.ItemIndex)("ID").ToString() & "',false);")
                Else
                    hyper.Text = "审核"
                    hyper.Attributes.Add("OnClick", "reviewComment('" & DT_Data.Rows(e.Item.ItemIndex)("ID").ToString() & "',true);")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' 获取筛选查询
    ''' </summary>
    Public Function getWhereList(ByVal sele As Integer, ByVal ishd As String) As ArrayList
        Dim _wherelist As New ArrayList
        Dim _spw1 As SqlWhereParam
        Select Case sele
            Case 0

                ' Mode 0 returns Nothing rather than a list; DataBind never calls this for mode 0.
                Return Nothing
            Case 1
                ' Any ishd other than exactly "true", Nothing included, filters on IsHd = False.
                If ishd = "true" Then
                    _spw1 = New SqlWhereParam("IsHd", True, SqlWhereType.Equal, LogicType.And_)
                Else
                    _spw1 = New SqlWhereParam("IsHd", False, SqlWhereType.Equal, LogicType.And_)
                End If
            Case 2
                _spw1 = New SqlWhereParam("IsApproved", False, SqlWhereType.Equal, LogicType.And_)

        End Select
        _wherelist.Add(_spw1)
        Return _wherelist
    End Function
End Class
