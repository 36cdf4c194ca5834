''' <summary>
''' 回复短消息 (AddMessage.aspx?t=r&amp;id=原消息): 发给原发件人, ParentID 为原消息;
''' 发短消息 (AddMessage.aspx?UserName=收件人): 发给该会员
''' </summary>
Public Class AddMessage
    Inherits Zenvanex.Web.UserPage

    Protected WithEvents txtTitle As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtContext As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents btnSend As Global.System.Web.UI.WebControls.Button

    Private _parent As Zenvanex.BLL.Message.Message

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Request.Params("t") <> "r" Then Return
        _parent = Zenvanex.BLL.Message.Provider.NewMessage
        _parent.ID = New Guid(Request.Params("id"))
        Zenvanex.BLL.Message.Provider.Messages.Data = _parent
        If Not Zenvanex.BLL.Message.Provider.Messages.SelectSingleInstance Then
            Zenvanex.Web.MsgBox.ShowAndRedirect(Page, Me.GetType(), "查询失败！", "MessageList.aspx")
        ElseIf Not IsPostBack Then
            txtTitle.Text = "回复: " & _parent.Title
        End If
    End Sub

    Private Sub btnSend_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSend.Click
        Dim name As String = User.Identity.Name
        If __AdminDebug Then name = __AdminName
        Dim msg As Zenvanex.BLL.Message.Message = Zenvanex.BLL.Message.Provider.NewMessage
        msg.SendUserName = name
        msg.ReceiveUserName = If(_parent Is Nothing, Request.Params("UserName"), _parent.SendUserName)
        If _parent IsNot Nothing Then msg.ParentID = _parent.ID
        msg.Title = txtTitle.Text
        msg.Context = txtContext.Text
        Zenvanex.BLL.Message.Provider.Messages.Data = msg
        If Zenvanex.BLL.Message.Provider.Messages.CreateInstance() Then
            Zenvanex.Web.MsgBox.ShowAndRedirect(Page, Me.GetType(), "发送成功！", "MessageList.aspx")
        Else
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType(), "发送失败！")
        End If
    End Sub
End Class
