Imports System.Security.Principal

Namespace Site

    ''' <summary>
    ''' 用户接口
    ''' </summary>
    ''' <remarks></remarks>
    Public Interface IUser
        Inherits IPrincipal

        ''' <summary>
        ''' 是否已经过期
        ''' </summary>
        ReadOnly Property Expired() As Boolean

        ''' <summary>
        ''' 发出时间
        ''' </summary>
        Property IssueDate() As Date

        ''' <summary>
        ''' 到期时间
        ''' </summary>
        Property Expiration() As Date

        ''' <summary>
        ''' 是否为空
        ''' </summary>
        ReadOnly Property IsEmpty() As Boolean

        ''' <summary>
        ''' 是否为系统管理员
        ''' </summary>
        ReadOnly Property IsManager() As Boolean

        ''' <summary>
        ''' 用户数据
        ''' </summary>
        Property Data() As String

    End Interface

End Namespace
