Imports System.Web.UI
Imports System.Web.Configuration

''' <summary>
''' 页面基类(UserPage、PhonePage、ManagePage 与登录页的基类)
''' </summary>
''' <remarks>
''' appSettings: AdminDebug ("true" 时跳过身份验证)，AdminName (调试时页面使用的用户名)。
''' </remarks>
Public Class Page
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' 管理员名
    ''' </summary>
    Public Shared ReadOnly __AdminName As String = WebConfigurationManager.AppSettings("AdminName")

    ''' <summary>
    ''' 管理员调试状态
    ''' </summary>
    Public Shared ReadOnly __AdminDebug As Boolean = String.Equals(WebConfigurationManager.AppSettings("AdminDebug"), "true", StringComparison.OrdinalIgnoreCase)

    ''' <summary>
    ''' 当前用户(由 AuthenticateModule 放入 Context.User)
    ''' </summary>
    Public Shadows ReadOnly Property User() As Site.User
        Get
            Dim u As Site.User = TryCast(Me.Context.User, Site.User)
            If u Is Nothing Then
                u = New Site.User
            End If
            Return u
        End Get
    End Property

    ''' <summary>
    ''' 回发的 __EVENTARGUMENT，回发时不为 Nothing
    ''' </summary>
    Public ReadOnly Property PostEventArgument() As String
        Get
            Dim arg As String = Me.Request.Form("__EVENTARGUMENT")
            If arg Is Nothing Then
                arg = String.Empty
            End If
            Return arg
        End Get
    End Property

    ''' <summary>
    ''' 是否需要登录
    ''' </summary>
    Public Overridable ReadOnly Property EnableAutenticated() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' 身份验证，未登录时抛出 UserException
    ''' </summary>
    Protected Overridable Sub OnAuthenticate()
        If Me.EnableAutenticated AndAlso Not Me.User.Identity.IsAuthenticated Then
            Throw New UserException
        End If
    End Sub

    ''' <summary>
    ''' 关闭全屏层的客户端脚本
    ''' </summary>
    ''' <param name="id">层的ID</param>
    Public Function RemoveFullScreenEventReference(ByVal id As String) As String
        Return "Zenvanex.RemoveFullScreen('" & id & "')"
    End Function

    ''' <summary>
    ''' 输出客户端脚本库 (Zenvanex.$ 等)
    ''' </summary>
    Protected Overrides Sub OnPreRender(ByVal e As System.EventArgs)
        MyBase.OnPreRender(e)
        Me.ClientScript.RegisterClientScriptResource(GetType(Page), "Zenvanex.js")
    End Sub

End Class

''' <summary>
''' 用户未登录异常
''' </summary>
Public NotInheritable Class UserException
    Inherits Exception
    Public Sub New()
        MyBase.New("用户未登录,请先登录")
    End Sub
End Class
