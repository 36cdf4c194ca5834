Imports System.Web
Imports System.Web.Security
Imports System.Web.UI

Imports Zenvanex.Web.Controls
Imports Zenvanex.Web.Page
Imports Zenvanex.Page

''' <summary>
''' ManageMasterBase 用于后台管理页面和前台用户页面的MasterPage
''' </summary>
''' <remarks></remarks>
Public Class UserMasterBase
    Inherits System.Web.UI.MasterPage



    ''' <summary>
    ''' 管理员名
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly __AdminName As String = Zenvanex.Web.Page.__AdminName

    ''' <summary>
    ''' 管理员调试状态
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared ReadOnly __AdminDebug As Boolean = Zenvanex.Web.Page.__AdminDebug


    ''' <summary>
    ''' 页面对象的Init事件
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
    End Sub

    ''' <summary>
    ''' 页面对象的Load事件
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    ''' <summary>
    ''' 身份验证
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub OnAuthenticate()
        If Not (Me.Page.User.Identity.IsAuthenticated) Then
            Throw New UserException
        End If
    End Sub

End Class
