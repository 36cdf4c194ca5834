' Declares a role with a name and a system flag, plus the link record that assigns one user to one
' role by GUIDs.
Imports Zenvanex.DAL

Imports Zenvanex.DAL.ComponentModel
Imports System
Namespace Role
    Public Interface IRole

#Region "Role 成员"

        Property ID() As Guid


        Property RoleName() As String


        Property IsSystem() As Boolean

#End Region

    End Interface
    Public Interface IUsersInRole

#Region "Role 成员"

        Property UserID() As Guid


        Property RoleID() As Guid

#End Region

    End Interface
End Namespace
