Imports System.Web.UI.WebControls
Imports Zenvanex.BLL.Message
Imports Zenvanex.DAL
Public Class MessageList
    Inherits Zenvanex.Web.UserPage

    Protected count As Integer
    Private _userName As String
    ''' <summary>
    ''' The user name is resolved before anything else because both DataBind and the count query
    ''' below filter on _userName. When __AdminDebug is set, __AdminName replaces the signed-in
    ''' identity.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If __AdminDebug Then
            _userName = __AdminName
        Else
            _userName = Page.User.Identity.Name
        End If
        ' Registering the page type lets client script call the methods marked AjaxMethod, such as
        ' DelMsgs.
        Ajax.Utility.RegisterTypeForAjax(GetType(MessageList))
        ' The repeater is bound only on the first request, while count is recomputed on every
        ' request, postbacks included.
        If Not Page.IsPostBack Then
            DataBind()
        End If
        count = Provider.Messages.GetMessageCountByUserName(_userName)
    End Sub

    Private Sub DataBind()
        Page2._urlPageIndexName = "page"
        Page2._pageSize = Me.PageSize
        ' An empty value leaves CurrentPage unchanged. A non-numeric value makes CInt throw.
        If (Web.Common.Q("page").Length > 0) Then
            CurrentPage = CInt(Web.Common.Q("page"))
        End If
        ' Only messages whose ReceiveUserName equals the current user are fetched, 25 per page and
        ' newest first. PageCount is filled by the call and then handed to Page2.
        Dim whereParamList As New ArrayList
        whereParamList.Add(New SqlWhereParam("ReceiveUserName", _userName))
        DT_Data = Provider.Messages.GetPageInstanceByWhereList(CurrentPage, 25, PageCount, whereParamList, "CreationDate DESC")
        Page2.PageCount = PageCount
        Repeater1.DataSource = DT_Data
        Repeater1.DataBind()
    End Sub
    ''' <summary>
    ''' 删除消息
    ''' </summary>
    ''' <param name="msgIDs">消息编号组</param>
    ''' <returns>删除结果</returns>
    <Ajax.AjaxMethod()> _
    Public Function DelMsgs(ByVal msgIDs() As String) As Boolean
        ' A null or empty array returns False without reaching the provider.
        If msgIDs Is Nothing OrElse msgIDs.Length = 0 Then
            Return False
        End If
        ' A fresh message object is set as Data before the bulk delete. The rows to delete come
        ' from the where list built from msgIDs.
        Dim Replies As Zenvanex.BLL.Message.Message = Provider.NewMessage
        Provider.Messages.Data = Replies
        Return Provider.Messages.DeletesIntance(ConvertWhereListByStrings(msgIDs), True)
    End Function

    Private Sub Repeater1_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles Repeater1.ItemDataBound

        ' Header, footer and separator items are skipped, so FindControl runs only on data rows.
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then

            Dim icon As System.Web.UI.HtmlControls.HtmlGenericControl = CType(e.Item.FindControl("icon"), Global.System.Web.UI.HtmlControls.HtmlGenericControl)
            ' ItemIndex is used as a row index into DT_Data, which matches because the repeater
            ' was bound directly to DT_Data. Read messages get the icon_open class and unread ones
            ' get icon.
            If CType(DT_Data.Rows(e.Item.ItemIndex)("IsReaded"), Boolean) Then
                icon.Attributes.Add("class", "icon_open")
            Else
                icon.Attributes.Add("class", "icon")
            End If

        End If
    End Sub
End Class
