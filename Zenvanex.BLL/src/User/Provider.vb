' Gives single-point access to user records and the user collection. It does this through one
' private shared ProviderBase instance registered under the keys "BLL" and "User".
Imports System
Imports System.ComponentModel
Namespace User
    Public Class Provider
        Inherits ZenvaNex.Activator.ProviderBase
        Private Sub New()
            MyBase.New("BLL", "User")
        End Sub
        ''' <summary>
        ''' Created once, when the class is first used. The private constructor means all callers
        ''' share it.
        ''' </summary>
        Private Shared _Instance As New Provider
        Public Shared Function [NewUser]() As Zenvanex.BLL.User.IUser
            Return _Instance.NewInstance(Of User)("User")
        End Function

        Public Shared ReadOnly Property Users() As Users
            Get
                Return _Instance.GetInstance(Of Users)("Users")
            End Get
        End Property
    End Class
End Namespace
