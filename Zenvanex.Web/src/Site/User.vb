Imports Zenvanex.Web.Passport
Imports System.Security.Principal
Imports Bll = Zenvanex.BLL

Namespace Site
    ''' <summary>
    ''' Serves as both principal and identity: Identity returns Me, and authentication is worked out
    ''' from Name and Expiration alone.
    ''' </summary>
    Public Class User
        Implements IUser, IIdentity

        ''' <summary>
        ''' Data gets a fresh GUID string, and Expiration and IssueDate both get the same instant. A
        ''' new User is therefore already Expired, and with an empty Name it is not authenticated
        ''' until the caller sets Name and a later Expiration.
        ''' </summary>
        Public Sub New()
            Dim now As Date = Date.Now
            Me._Data = System.Guid.NewGuid().ToString()
            Me._Expiration = now
            Me._IssueDate = now
            Me._Name = String.Empty
        End Sub

        Private _Data As String
        Private _Expiration As Date
        Private _IssueDate As Date
        Private _Name As String

        Public Property Data() As String Implements IUser.Data
            Get
                Return Me._Data
            End Get
            Set(ByVal value As String)
                Me._Data = value
            End Set
        End Property

        ''' <summary>
        ''' Cookie 的到期时间，在到期时间之前可以发出一个永久 Cookie。
        ''' </summary>
        Public Property Expiration() As Date Implements IUser.Expiration
            Get
                Return Me._Expiration
            End Get
            Set(ByVal value As Date)
                Me._Expiration = value
            End Set
        End Property

        ''' <summary>
        ''' 表示 Cookie 是否已经过期。
        ''' </summary>
        Public ReadOnly Property Expired() As Boolean Implements IUser.Expired
            Get
                ' The >= comparison means the exact Expiration instant already counts as expired.
                ' Date.Now is local time, so Expiration must be set in local time as well.
                Return Date.Now >= Me._Expiration
            End Get
        End Property

        ''' <summary>
        ''' 是否为空
        ''' </summary>
        Public ReadOnly Property IsEmpty() As Boolean Implements IUser.IsEmpty
            Get
                ' IsEmpty depends only on Name, through ZenvaNex.[String].IsNullOrEmpty; Data and
                ' the dates play no part.
                Return ZenvaNex.[String].IsNullOrEmpty(Me._Name)
            End Get
        End Property

        ''' <summary>
        ''' 是否为系统管理员。
        ''' </summary>
        Public ReadOnly Property IsManager() As Boolean Implements IUser.IsManager
            Get
                ' Each read queries the role provider by name. It does not check IsAuthenticated,
                ' so an expired user's name is still looked up.
                Return Bll.Role.Provider.UserInRoles.IsSystemByUserName(Me._Name)
            End Get
        End Property

        ''' <summary>
        ''' Cookie 的发出时间。
        ''' </summary>
        Public Property IssueDate() As Date Implements IUser.IssueDate
            Get
                Return Me._IssueDate
            End Get
            Set(ByVal value As Date)
                Me._IssueDate = value
            End Set
        End Property

        ''' <summary>
        ''' 用户名称
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Name() As String
            Get
                ' This public Name does not implement IIdentity.Name; the private __Name below
                ' does, and both return the same field.
                Return Me._Name
            End Get
            Set(ByVal value As String)
                Me._Name = value
            End Set
        End Property

        ''' <summary>
        ''' 身份验证类型
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property AuthenticationType() As String Implements IIdentity.AuthenticationType
            Get
                Return "Zenvanex.Web.Site"
            End Get
        End Property

        ''' <summary>
        ''' 请求该标识的用户是否已通过 身份验证。
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property IsAuthenticated() As Boolean Implements IIdentity.IsAuthenticated
            Get
                ' Example: Name "alice" with Expiration set 30 minutes ahead gives True; once
                ' Date.Now reaches Expiration, it gives False.
                Return Not Me.IsEmpty AndAlso Not Me.Expired
            End Get
        End Property

        ''' <summary>
        ''' 获取当前用户的名称。
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private ReadOnly Property __Name() As String Implements IIdentity.Name
            Get
                Return Me._Name
            End Get
        End Property

        ''' <summary>
        ''' 用户标识，请求的用户。
        ''' </summary>
        Public ReadOnly Property Identity() As IIdentity Implements IPrincipal.Identity
            Get
                ' Returns the same object, so IIdentity.Name and IsAuthenticated come from this
                ' instance.
                Return Me
            End Get
        End Property

        ''' <summary>
        ''' 表示用户是否属于特定角色。
        ''' </summary>
        ''' <param name="role"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function IsInRole(ByVal role As String) As Boolean Implements IPrincipal.IsInRole
            ' AndAlso skips both provider calls when the user is not authenticated. Otherwise the
            ' user ID is looked up from Name, and the role table is filtered by DataTable.Select
            ' with single quotes doubled, so a role of O'Neil becomes 'O''Neil' in the filter. The
            ' method returns True if any row matches. role must not be Nothing once authenticated,
            ' because Replace is called on it.
            Return Me.IsAuthenticated AndAlso Bll.Role.Provider.UserInRoles.GetRoleTableByUserID(Bll.User.Provider.Users.GetUserIDByUserName(Me._Name)).Select("Rolename = '" & role.Replace("'", "''") & "'").Length > 0
        End Function


    End Class
End Namespace
