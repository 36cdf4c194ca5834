Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.HtmlControls.HtmlTableCell
Imports Zenvanex.BLL.User
Imports System.Xml.XPath
Imports Zenvanex.BLL.Role
Imports System.Web.Mail
Imports System.Guid
Imports System.Data
Imports Zenvanex.Web


Imports Zenvanex.Web.Attachment
Imports Zenvanex.Web.Uploads
Imports Zenvanex.DAL
Imports Zenvanex.BLL.Log
Imports Zenvanex.BLL
Imports Zenvanex.Common.Validator
Imports System.Runtime.Serialization.Formatters.Binary
Imports Zenvanex.Web.Passport
Imports System.Web.Script.Serialization

''' <summary>
''' Edits one user's profile fields and role assignments; the user is identified by a GUID string
''' taken from the ID query string.
''' </summary>
Public Class UserUpdate
    Inherits Zenvanex.Web.ManagePage

    ''' <summary>
    ''' Page fields do not survive requests, so userID is carried across postbacks in lblID's text.
    ''' </summary>
    Public userID As String
    Private userIns As Zenvanex.BLL.User.User

    ''' <summary>
    ''' Shared role provider used by delUserRole and addUserRole.
    ''' </summary>
    Private PassUserRole As Zenvanex.BLL.Role.UsersInRoles = Zenvanex.BLL.Role.Provider.UserInRoles

    Private msg As String

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Registers this type so its AjaxMethod functions, such as UpdateRoles, can be called from
        ' client script.
        Ajax.Utility.RegisterTypeForAjax(GetType(UserUpdate))

        If Not IsPostBack Then
            ' ID must be a GUID string, or New Guid in DataBind throws.
            userID = Request.QueryString("ID")
            lblID.Text = userID

            DataBind()
        Else
            userID = lblID.Text

        End If


    End Sub

#Region "Role"

    Public Function delUserRole(ByVal userID As String) As Boolean

        ' Deletes the role rows whose UserID matches; returns False when the delete is not
        ' attempted.
        If Not userID Is Nothing Or userID <> "" Then
            Dim listParam As New ArrayList

            Dim where1 As New SqlWhereParam("UserID", userID, SqlWhereType.Equals, LogicType.And)

            listParam.Add(where1)

            Return PassUserRole.DeletesIntance(listParam, True)
        End If

        Return False
    End Function

    ''' <summary>
    ''' Hands the role to the provider through its Data slot, then creates it; Nothing gives False
    ''' with no call.
    ''' </summary>
    Public Function addUserRole(ByVal userRole As UsersInRole) As Boolean
        If Not userRole Is Nothing Then
            PassUserRole.Data = userRole
            Return PassUserRole.CreateInstance
        End If

        Return False
    End Function

#End Region

    ''' <summary>
    ''' Loads the user through the provider's Data slot, then copies its fields into the form; the
    ''' return value of SelectSingleInstance is not checked here.
    ''' </summary>
    Private Sub DataBind()
        MyBase.DataBind()

        If userIns Is Nothing Then userIns = Zenvanex.BLL.User.Provider.NewUser()

        userIns.ID = New System.Guid(userID)
        Zenvanex.BLL.User.Provider.Users.Data = userIns
        Zenvanex.BLL.User.Provider.Users.SelectSingleInstance()


        txtUserName.Text = userIns.UserName
        txtNick.Text = userIns.Nick
        txtEmail.Text = userIns.Email

        ' Province and city are passed to client script as JSON-encoded literals, so quotes in the
        ' values cannot break the script.
        Page.ClientScript.RegisterStartupScript(Me.GetType, "setValue", "<script >setValue(" + ToJsString(userIns.Province) + "," + ToJsString(userIns.City) + ");</script>")

        txtTEL.Text = userIns.TEL

        radGender.SelectedValue = userIns.Gender

        txtRealName.Text = userIns.RealName
        txtIM.Text = userIns.IM


        calBirthday.Text = userIns.Birthday

        ' Repeater1 lists the roles the user lacks, Repeater2 the roles it has.
        Dim ht As DataTable = Zenvanex.BLL.Role.Provider.UserInRoles.GetNotRoleTableByUserID(userID)
        Repeater1.DataSource = ht
        Repeater1.DataBind()

        Dim ht1 As DataTable = Zenvanex.BLL.Role.Provider.UserInRoles.GetRoleTableByUserID(userID)
        Repeater2.DataSource = ht1
        Repeater2.DataBind()

    End Sub

    ''' <summary>
    ''' Nothing becomes an empty string, giving the literal "" in the script; a value containing a
    ''' double quote comes out escaped with a backslash.
    ''' </summary>
    Private Shared Function ToJsString(ByVal value As String) As String
        Return New JavaScriptSerializer().Serialize(If(value, String.Empty))
    End Function

    ''' <summary>
    ''' Reloads the stored record first, then overwrites it with form values; on failure msg holds
    ''' the text shown to the user.
    ''' </summary>
    Private Function UpdateUser() As Boolean
        Dim hasData As Boolean = False
        If userIns Is Nothing Then userIns = Zenvanex.BLL.User.Provider.NewUser()

        userIns.ID = New System.Guid(userID)
        Zenvanex.BLL.User.Provider.Users.Data = userIns

        hasData = Zenvanex.BLL.User.Provider.Users.SelectSingleInstance
        If Not hasData Then
            msg = "获取用户数据出错!"
            Return False
        End If

        userIns.UserName = txtUserName.Text
        userIns.Nick = txtNick.Text
        userIns.Email = txtEmail.Text
        ' City and province are read from the posted form by their client-side names, which depend
        ' on the content placeholder's ID.
        userIns.City = Request.Params("ctl00_ContentPlaceHolder1_City")
        userIns.Province = Request.Params("ctl00_ContentPlaceHolder1_Province")
        userIns.TEL = txtTEL.Text
        userIns.Gender = radGender.SelectedValue
        userIns.RealName = txtRealName.Text
        userIns.IM = txtIM.Text

        ' An invalid date stops the update before anything is saved.
        If IsDate(calBirthday.Text) Then
            userIns.Birthday = calBirthday.Text
        Else
            MsgBox.Show(Page, Me.GetType, "日期格式错误!")
            Return False
        End If


        Zenvanex.BLL.User.Provider.Users.Data = userIns
        ' Success is recognised only when the returned message equals this exact text; any other
        ' text counts as failure and is shown.
        msg = Zenvanex.Web.Passport.Provider.ModifyUserInfo(userIns)

        If msg = "更新成功" Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' On success the message is shown and the browser goes to UserList.aspx; otherwise only the
    ''' message is shown.
    ''' </summary>
    Protected Sub btnSumbit_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSumbit.Click
        Dim r As Boolean = UpdateUser()

        If r Then
            MsgBox.ShowAndRedirect(Page, Me.GetType, msg, "UserList.aspx")
            Return
        End If

        MsgBox.Show(Page, Me.GetType, msg)
    End Sub

    ''' <summary>
    ''' Called from client script without a postback; it uses none of the page's state, only the
    ''' arguments passed in.
    ''' </summary>
    <Ajax.AjaxMethod()> _
    Public Function UpdateRoles(ByVal userID As String, ByVal roles As String()) As Boolean
        Return Zenvanex.BLL.Role.Provider.UserInRoles.Update(userID, roles)
    End Function

    ''' <summary>
    ''' The user-info and date-picker scripts are included on every request, postbacks too.
    ''' </summary>
    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As EventArgs) Handles Me.PreRender
        Page.ClientScript.RegisterClientScriptInclude("UserInfo", "/JS/User/UserInfo.js")
        Page.ClientScript.RegisterClientScriptInclude("WdatePicker", "/My97DatePicker/My97DatePicker/WdatePicker.js")
    End Sub
End Class
