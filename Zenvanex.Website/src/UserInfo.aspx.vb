' Shows the signed-in user's profile in a form and saves the edits back. Page_Load fills the
' controls on the first request and passes province and city to a client setValue script, which
' selects them in the lists. imgbt_update_Click loads the stored User record and checks the
' birthday. It copies the form values onto the record, assigns it to the provider's Data property
' and calls UpdateInstance. Uploader_Init sets up the uploader so that picking an image writes its
' path into the ImageUrl box.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Zenvanex.Web
Imports Zenvanex.Web.Page
Imports Zenvanex.BLL
Partial Public Class UserInfo
    Inherits Zenvanex.Web.UserPage

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If (Not Page.IsPostBack) Then
            Dim name As String = Page.User.Identity.Name
            If __AdminDebug Then
                name = __AdminName
            End If

            Dim m As Zenvanex.BLL.User.User = Zenvanex.BLL.User.Provider.Users.GetUserByName(name)
            lbl_username.InnerText = name
            lbl_email.InnerText = m.Email
            lbl_date.InnerHtml = m.CreationDate
            uname.Value = m.RealName
            unick.Value = m.Nick
            selectSex.Value = m.Gender
            ubirthday.Value = m.Birthday
            uqq.Value = m.IM
            utel.Value = m.TEL
            ImageUrl.Value = m.ImageUrl
            ' JavaScriptStringEncode escapes quotes so each value can sit inside a single-quoted
            ' script literal; the "setValue" key registers the script once per page.
            Page.ClientScript.RegisterStartupScript(Me.GetType(), "setValue", "<script >setValue('" + System.Web.HttpUtility.JavaScriptStringEncode(m.Province) + "','" + System.Web.HttpUtility.JavaScriptStringEncode(m.City) + "');</script>")
        End If
    End Sub

   
    Protected Sub imgbt_update_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgbt_update.Click
        Dim name As System.String = uname.Value
        Dim nick As System.String = unick.Value
        Dim sex As System.String = selectSex.Value
        ' Province and city are read as raw posted values under their full naming-container names.
        ' This works only while the master page and placeholder IDs stay the same.
        Dim province As System.String = Request.Form("ctl00$ContentPlaceHolder1$Province")
        Dim city As System.String = Request.Form("ctl00$ContentPlaceHolder1$City")
        Dim birth As System.String = ubirthday.Value
        Dim qq As System.String = uqq.Value
        Dim tel As System.String = utel.Value
        Dim imgPath As String = ImageUrl.Value
        Dim userName As String = Page.User.Identity.Name

        If __AdminDebug Then
            userName = __AdminName
        End If
        ' Starting from the stored record keeps any fields the form does not edit at their saved
        ' values when the record is written back.
        Dim cur As Zenvanex.BLL.User.User = Zenvanex.BLL.User.Provider.Users.GetUserByName(userName)
        ' An empty or malformed birthday shows a message; Int32.Parse below throws on empty or
        ' malformed input before anything is saved.
        Dim birthDate As Date
        If Not Date.TryParse(birth, birthDate) Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType(), "生日格式不正确，请重新填写！")
            Return
        End If
        ' For example, "1990-05-01" parses to 1 May 1990 and replaces the stored birthday.
        cur.Birthday = birthDate
        cur.UserName = userName
        cur.TEL = tel
        cur.RealName = name
        cur.Province = province
        cur.City = city
        cur.Nick = nick
        cur.IM = qq
        ' The selected option's value must be an integer string, for example "1" becomes Gender 1.
        cur.Gender = Int32.Parse(sex)
        cur.ImageUrl = imgPath
        ' UpdateInstance saves whatever record is held in Data, so Data must be set first.
        Zenvanex.BLL.User.Provider.Users.Data = cur
        If Zenvanex.BLL.User.Provider.Users.UpdateInstance(True) Then
            ' Redirecting to the same page runs Page_Load again, so the form shows the values that
            ' were just saved.
            Zenvanex.Web.MsgBox.ShowAndRedirect(Page, Me.GetType(), "个人信息更新成功！", "userInfo.aspx")
        Else
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType(), "服务器忙，请稍候进行更新操作！")
        End If
    End Sub
#Region " Fields "

    Protected WithEvents lbl_username As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    Protected WithEvents lbl_email As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    Protected WithEvents lbl_date As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    Protected WithEvents uname As Global.System.Web.UI.HtmlControls.HtmlInputText

    Protected WithEvents unick As Global.System.Web.UI.HtmlControls.HtmlInputText

    Protected WithEvents selectSex As Global.System.Web.UI.HtmlControls.HtmlSelect

    Protected WithEvents ImageUrl As Global.System.Web.UI.HtmlControls.HtmlInputText

    Protected WithEvents uqq As Global.System.Web.UI.HtmlControls.HtmlInputText

    Protected WithEvents utel As Global.System.Web.UI.HtmlControls.HtmlInputText

    Protected WithEvents Province As Global.System.Web.UI.WebControls.DropDownList

    Protected WithEvents City As Global.System.Web.UI.WebControls.DropDownList

    Protected WithEvents ubirthday As Global.System.Web.UI.HtmlControls.HtmlInputText

    Protected WithEvents imgbt_update As Global.System.Web.UI.WebControls.ImageButton

    Protected WithEvents ScriptManager1 As Global.System.Web.UI.ScriptManager

    Protected WithEvents UploaderPanel As Global.System.Web.UI.UpdatePanel

    Protected WithEvents Uploader As Global.Zenvanex.Web.Controls.Uploader
#End Region

    Protected Sub Uploader_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Uploader.Init
        Uploader.CancelScript = Me.RemoveFullScreenEventReference("page-uploader")
        ' The postback targets UploaderPanel and leaves "{0}" as the argument placeholder for the
        ' uploader to fill in.
        Uploader.DeleteItemScript = Page.ClientScript.GetPostBackClientHyperlink(UploaderPanel, "{0}")
        ' Choosing an item writes its value into the ImageUrl input, located by ClientID, and then
        ' closes the full-screen uploader.
        Uploader.SelectItemScript = "Zenvanex.$('" + ImageUrl.ClientID + "').value='{0}';" + Me.RemoveFullScreenEventReference("page-uploader") + ";"
    End Sub
End Class
