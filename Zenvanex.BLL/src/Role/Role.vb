' Manages roles in DT_Passport_Roles and user-to-role links in DT_Passport_UsersInRoles. Role maps
' three properties to Data indices 0 to 2, and UsersInRole maps two Guid properties to 0 and 1.
' Roles checks whether a role name exists. UsersInRoles lists a user's roles, tells whether any of
' them is a system role, and replaces a user's full role set. Both handlers are reached through
' the single shared Provider, which UsersInRoles itself uses to build objects and to load roles,
' so Provider.Roles.Data is overwritten as a side effect.
Imports System.ComponentModel
Imports Zenvanex.DAL.ComponentModel
Imports ZenvaNex.ComponentModel
Imports ZenvaNex.Activator


Namespace Role

''' <summary>
''' 该类是角色类
''' </summary>
''' <remarks></remarks>
Public Class Role
    Inherits Zenvanex.DAL.DataBase
    Implements IRole
#Region "私有变量"
    Private _ID As Guid
    Dim _IsSystem As Boolean
    Dim _RoleName As String
#End Region

#Region "属性"
    Sub New()
        ' Defaults to a new Guid, an empty name and a non-system role.
        Me.New(Guid.NewGuid, "", False)
    End Sub
    Sub New(ByVal id As Guid, ByVal roleName As String, ByVal isSystem As Boolean)
        Me._ID = id
        Me._RoleName = roleName
        Me._IsSystem = isSystem
    End Sub


    <Edit(True, "角色ID", True)> _
    <Data(0, DAL.ComponentModel.DataType.Guid)> _
    Public Property ID() As Guid Implements IRole.ID
        Get
            Return _ID
        End Get
        Set(ByVal value As Guid)
            _ID = value
            Updated(0)
        End Set
    End Property
    <Edit(True, "是否为系统角色", True)> _
    <Data(1)> _
    Public Property IsSystem() As Boolean Implements IRole.IsSystem
        Get
            Return _IsSystem
        End Get
        Set(ByVal value As Boolean)
            _IsSystem = value
            Updated(1)
        End Set
    End Property
    <Edit(True, "角色名称", True)> _
    <Data(2)> _
    Public Property RoleName() As String Implements IRole.RoleName
        Get
            Return _RoleName
        End Get
        Set(ByVal value As String)
            _RoleName = value
            Updated(2)
        End Set
    End Property
#End Region

#Region "数据库属性"
    ''' <summary>
    ''' Three matches Data indices 0 to 2 on ID, IsSystem and RoleName.
    ''' </summary>
    Public Overrides ReadOnly Property Columns() As Integer
        Get
            Return 3
        End Get
    End Property

    Public Overrides ReadOnly Property TableName() As String
        Get
            Return "DT_Passport_Roles"
        End Get
    End Property
#End Region

End Class


''' <summary>
''' 该类操作角色类
''' </summary>
''' <remarks></remarks>
Public Class Roles
    Inherits DAL.InstancesBase

#Region "私有变量"
    Private role As Role
#End Region

#Region "属性"
    ''' <summary>
    ''' Creates a blank Role on first read. Assigning an IData that is not a Role throws
    ''' InvalidCastException.
    ''' </summary>
    Public Overrides Property Data() As DAL.IData
        Get
            If Me.role Is Nothing Then
                Me.role = New Role
            End If
            Return CType(Me.role, DAL.IData)
        End Get
        Set(ByVal value As DAL.IData)
            Me.role = CType(value, Role)
        End Set
    End Property

    ''' <summary>
    ''' 根据角色名判断角色是否存在
    ''' </summary>
    ''' <param name="RoleName">字符如果为Allusers 表示所有用户,</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ExistRoleByRoleName(ByVal RoleName As String) As Boolean
        Dim arr As New ArrayList
        Dim para As New DAL.SqlWhereParam("RoleName", RoleName, DAL.SqlWhereType.Equal, DAL.LogicType.And)
        arr.Add(para)

        Return Me.GetCount(arr) > 0
    End Function

    Public Overrides Sub WriteLog(ByVal idate As DAL.IData, ByVal type As DAL.LogType, Optional ByVal where As String = "")
        BLL.Log.Provider.Logs.Write(idate, type, where)
    End Sub
#End Region
End Class


''' <summary>
''' Single shared provider for both Role and UsersInRole objects, created in the shared constructor
''' and named BLL and Role for the base class.
''' </summary>
Public Class Provider
    Inherits ProviderBase

    Private Shared _Instance As Provider
    Private Sub New()
        MyBase.New("BLL", "Role")
    End Sub
    Shared Sub New()
        _Instance = New Provider
    End Sub
    ''' <summary>
    ''' 角色实例化
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property Roles() As Roles
        Get
            Return _Instance.GetInstance(Of Roles)("Roles")
        End Get
    End Property

    ''' <summary>
    ''' 新建角色类
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function NewRole() As IRole
        Return _Instance.NewInstance(Of Role)("Role")
    End Function

    ''' <summary>
    ''' 用户角色实例化
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property UserInRoles() As UsersInRoles
        Get
            Return _Instance.GetInstance(Of UsersInRoles)("UsersInRoles")
        End Get

    End Property

    ''' <summary>
    ''' 新建用户角色实例
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function NewUsersInRole() As IUsersInRole
        ' Requests a UsersInRole under the key "UsersInRole" and returns it as IUsersInRole.
        Return _Instance.NewInstance(Of UsersInRole)("UsersInRole")
    End Function
End Class


Public Class UsersInRole
    Inherits Zenvanex.DAL.DataBase
    Implements IUsersInRole

#Region "私有变量"

    Private _RoleID As Guid

    Private _UserID As Guid
#End Region

#Region "属性"
    ''' <summary>
    ''' Leaves both IDs as Guid.Empty until they are set.
    ''' </summary>
    Public Sub New()

    End Sub
    Sub New(ByVal userID As Guid, ByVal roleID As Guid)
        _RoleID = roleID
        _UserID = userID
    End Sub

    <Edit(True, "角色ID", True)> _
    <Data(0, DAL.ComponentModel.DataType.Guid)> _
    Public Property RoleID() As Guid Implements IUsersInRole.RoleID
        Get
            Return _RoleID
        End Get
        Set(ByVal value As Guid)
            _RoleID = value
        End Set
    End Property
    <Data(1, DAL.ComponentModel.DataType.Guid)> _
    <Edit(True, "用户ID", True)> _
    Public Property UserID() As Guid Implements IUsersInRole.UserID
        Get
            Return _UserID
        End Get
        Set(ByVal value As Guid)
            _UserID = value
        End Set
    End Property
#End Region

#Region "数据库属性"
    ''' <summary>
    ''' Two matches Data indices 0 (RoleID) and 1 (UserID).
    ''' </summary>
    Public Overrides ReadOnly Property Columns() As Integer
        Get
            Return 2
        End Get
    End Property

    Public Overrides ReadOnly Property TableName() As String
        Get
            Return "DT_Passport_UsersInRoles"
        End Get
    End Property
#End Region
End Class


Public Class UsersInRoles
    Inherits DAL.InstancesBase
#Region "私有变量"
    Private usersInRole As UsersInRole
#End Region

#Region "属性"

    ''' <summary>
    ''' Creates a blank UsersInRole on first read. Other IData types throw InvalidCastException on
    ''' assignment.
    ''' </summary>
    Public Overrides Property Data() As DAL.IData
        Get
            If Me.usersInRole Is Nothing Then
                Me.usersInRole = New UsersInRole
            End If
            Return CType(Me.usersInRole, DAL.IData)
        End Get
        Set(ByVal value As DAL.IData)
            Me.usersInRole = CType(value, UsersInRole)
        End Set
    End Property

    Public Overrides Sub WriteLog(ByVal idate As DAL.IData, ByVal type As DAL.LogType, Optional ByVal where As String = "")
        BLL.Log.Provider.Logs.Write(idate, type, where)
    End Sub

    ''' <summary>
    ''' Returns True on the first system role found among the user's roles. Returns False when the
    ''' user has none, or when no role row is marked as system.
    ''' </summary>
    Public Function IsSystemByUserName(ByVal userName As String) As Boolean
        Dim userId As String = BLL.User.Provider.Users.GetUserIDByUserName(userName)
        Dim dt As DataTable = GetRolesByUserID(userId)

        For Each dr As DataRow In dt.Rows
            ' For each link row, a Role carrying only the linked ID is set as the shared Roles
            ' handler's Data. The check then reads r after SelectSingleInstance, so it relies on
            ' that call loading the row into the object it was given.
            Dim r As IRole = Provider.NewRole
            r.ID = New Guid(dr("RoleID").ToString)
            Provider.Roles.Data = r
            Provider.Roles.SelectSingleInstance()

            If r.IsSystem Then Return True
        Next


        Return False
    End Function

    ''' <summary>
    ''' 用户ID获取角色
    ''' </summary>
    ''' <param name="userId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetRolesByUserID(ByVal userId As String) As DataTable
        Dim arr As New ArrayList
        Dim para As New DAL.SqlWhereParam("UserID", userId, DAL.SqlWhereType.Equal, DAL.LogicType.And)
        arr.Add(para)

        Return Me.SelectsInstance(arr)
    End Function

    ''' <summary>
    ''' 获取用户包含用户的角色
    ''' </summary>
    ''' <param name="userId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetRoleTableByUserID(ByVal userId As String) As DataTable
        Dim sql As String
        ' The WHERE on b.UserID drops roles with no link, because their b columns are NULL. The
        ' LEFT JOIN therefore returns only roles linked to this user.
        sql = "SELECT a.ID,a.Rolename,a.IsSystem FROM DT_Passport_Roles a LEFT JOIN DT_Passport_UsersInRoles b ON a.ID = b.RoleID WHERE b.UserID = '" & Replace(userId, "'", "''") & "' "

        Return Me.ExceSql(sql)
    End Function

    ''' <summary>
    ''' Returns every column of the roles the user does not hold, the complement of
    ''' GetRoleTableByUserID. Quotes in userId are doubled the same way.
    ''' </summary>
    Public Function GetNotRoleTableByUserID(ByVal userId As String) As DataTable
        Dim sql As String
        sql = "SELECT * FROM DT_Passport_Roles " & _
        " WHERE ID NOT IN (SELECT RoleID ID FROM DT_Passport_UsersInRoles WHERE UserID =  '" & Replace(userId, "'", "''") & "' )"

        Return Me.ExceSql(sql)
    End Function

    ''' <summary>
    ''' 更新该用户所在要的角色
    ''' </summary>
    ''' <param name="UserID"></param>
    ''' <param name="rolesID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Update(ByVal UserID As String, ByVal rolesID() As String) As Boolean
        ' An empty or Nothing UserID returns False before anything is deleted.
        If UserID Is Nothing Or UserID = "" Then
            Return False
        End If

        Dim b As Boolean = False

        Dim para As DAL.SqlWhereParam
        Dim arr As New ArrayList
        para = New DAL.SqlWhereParam("UserID", UserID, DAL.SqlWhereType.Equal, DAL.LogicType.And)
        arr.Add(para)
        Me.DeletesIntance(arr, True)
        ' Nothing or an empty array is treated as valid and returns True, which leaves the user
        ' with no roles.
        If rolesID Is Nothing OrElse rolesID.Length = 0 Then
            Return True
        End If

        For Each s As String In rolesID
            Dim ur As UsersInRole = CType(Provider.NewUsersInRole, UsersInRole)
            ' Each role string and UserID must be Guid text; otherwise the Guid constructor throws
            ' FormatException partway through the loop.
            ur.RoleID = New Guid(s)
            ur.UserID = New Guid(UserID)
            ' Stops at the first failed insert and returns False. For roles A, B and C where B
            ' fails, the old links are already gone, A stays inserted and C is never tried.
            b = CType(Me.CreateInstance(ur), Boolean)
            If b = False Then Return b
        Next
        Return True
    End Function

    ''' <summary>
    ''' Returns the success flag boxed as Object, which Update casts back to Boolean. An Insert log
    ''' entry is written only when the insert affected at least one row.
    ''' </summary>
    Public Overloads Function CreateInstance(ByVal idate As DAL.IData) As Object
        Dim b As Boolean = Me.sqlOp.Insert(idate) > 0
        If b Then
            Me.WriteLog(idate, DAL.LogType.Insert)
        End If

        Return b
    End Function

    ''' <summary>
    ''' 根据角色名判断角色是否存在
    ''' </summary>
    ''' <param name="RoleName">字符如果为Allusers 表示所有用户,</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ExistRoleByRoleName(ByVal RoleName As String) As Boolean
        Return Provider.Roles.ExistRoleByRoleName(RoleName)
    End Function
#End Region

End Class
End Namespace
