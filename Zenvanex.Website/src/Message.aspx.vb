''' <summary>
''' Shows one private message chosen by the "id" request value, marks it read on each view, and lets
''' its receiver reply to it or delete it. DataBind loads the message through the provider's Data
''' property and SelectSingleInstance, and shows it only when IsReceiver passes. The id is kept in
''' lblid so the reply and delete handlers can find it on postback. Delete repeats the same load and
''' receiver check before deleting.
''' </summary>
Public Class Message
    Inherits Zenvanex.Web.UserPage
    Dim _id As String
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Ajax.Utility.RegisterTypeForAjax(GetType(Message))
        If Not Page.IsPostBack Then
            DataBind()
        End If
    End Sub
    Private Sub DataBind()
        _id = Request.Params("id")
        ' A missing id also lands here, since VB treats Nothing as equal to an empty string.
        If _id = "" Then
            Zenvanex.Web.MsgBox.ShowAndRedirect(Page, Me.GetType(), "查询失败！", "MessageList.aspx")
            Return
        End If
        lblid.Text = _id
        Dim _msg As Zenvanex.BLL.Message.Message
        _msg = Zenvanex.BLL.Message.Provider.NewMessage
        ' An id that is not a valid Guid makes New Guid throw.
        _msg.ID = New Guid(_id)
        Zenvanex.BLL.Message.Provider.Messages.Data = _msg
        If Zenvanex.BLL.Message.Provider.Messages.SelectSingleInstance AndAlso IsReceiver(_msg) Then
            _msg = Zenvanex.BLL.Message.Provider.Messages.Data
        Else
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType(), "查询失败！")
            Return
        End If
        lblTitle.Text = Server.HtmlEncode(_msg.Title)
        lblDate.Text = _msg.CreationDate
        lblSend.Text = _msg.SendUserName
        ' Title and body are HTML-encoded first; CRLF breaks in the body become <BR /> only after
        ' encoding, so the breaks still render as markup.
        lblContext.Text = Server.HtmlEncode(_msg.Context).Replace(vbCrLf, "<BR />")

        ' Each successful view by the receiver writes the read flag back through UpdateInstance.
        _msg.IsReaded = True
        Zenvanex.BLL.Message.Provider.Messages.Data = _msg
        Zenvanex.BLL.Message.Provider.Messages.UpdateInstance(True)
    End Sub
    ''' <summary>
    ''' Only the receiver (or the debug administrator, as in MessageList) reads and deletes a message.
    ''' </summary>
    Private Function IsReceiver(ByVal msg As Zenvanex.BLL.Message.Message) As Boolean
        Return String.Equals(msg.ReceiveUserName, If(__AdminDebug, __AdminName, User.Identity.Name), StringComparison.OrdinalIgnoreCase)
    End Function

    Private Sub receive_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles receive.ServerClick
        _id = lblid.Text
        If _id = "" Then
            Return
        End If
        Dim _url As String = "AddMessage.aspx?t=r&id=" & _id
        Response.Redirect(_url)
    End Sub

    Private Sub btnReturn_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReturn.ServerClick
        Dim _url As String = "MessageList.aspx"
        Response.Redirect(_url)
    End Sub

    Private Sub btnDel_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDel.ServerClick
        _id = lblid.Text
        If _id = "" Then
            Return
        End If

        Dim _msg As Zenvanex.BLL.Message.Message
        _msg = Zenvanex.BLL.Message.Provider.NewMessage
        _msg.ID = New Guid(_id)
        Zenvanex.BLL.Message.Provider.Messages.Data = _msg
        ' AndAlso short-circuits, so the delete runs only after the message is found and the
        ' receiver check passes; on any failure the handler returns without a message.
        If Zenvanex.BLL.Message.Provider.Messages.SelectSingleInstance AndAlso IsReceiver(_msg) AndAlso Zenvanex.BLL.Message.Provider.Messages.DeleteInstance(True) Then
            Zenvanex.Web.MsgBox.ShowAndRedirect(Page, Me.GetType(), "删除成功！", "MessageList.aspx")
            Return
        End If

    End Sub
End Class
