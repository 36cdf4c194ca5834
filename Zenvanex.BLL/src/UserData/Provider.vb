' Gives single-point access to per-user media records and their collection, through one private
' shared ProviderBase instance registered under "BLL" and "UserData".
Namespace UserData
    Public Class Provider
        Inherits ZenvaNex.Activator.ProviderBase
        Private Sub New()
            MyBase.New("BLL", "UserData")
        End Sub
        Private Shared _Instance As New Provider
        Public Shared Function NewUserData() As IUserData
            Return _Instance.NewInstance(Of UserData)("UserData")
        End Function
        Public Shared ReadOnly Property UserDatas() As UserDatas
            Get
                Return _Instance.GetInstance(Of UserDatas)("UserDatas")
            End Get
        End Property
    End Class
End Namespace
