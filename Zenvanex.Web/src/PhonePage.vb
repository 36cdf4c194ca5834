' Base page that, unless the admin debug flag is set, requires a non-empty "username" session
' value before page init and otherwise throws PhoneException. It also holds paging fields for
' derived pages and a helper that turns an ID array into OR-chained ID equality conditions.
Imports Zenvanex.BLL
Imports Zenvanex.DAL

Public Class PhonePage
    Inherits Page


    Protected PageCount As Integer = 0
    Protected CurrentPage As Integer = 1
    Protected PageSize As Integer = 8
    Protected username As String = ""
    Protected DT_Data As DataTable
    ''' <summary>
    ''' The check runs in PreInit after the base call, so a derived page without a session user
    ''' stops before any later page stage.
    ''' </summary>
    Protected Overrides Sub OnPreInit(ByVal e As System.EventArgs)
        MyBase.OnPreInit(e)

        If Zenvanex.Web.Page.__AdminDebug = False Then
            OnAuthenticate()
        End If
    End Sub

    Protected Overrides Sub OnAuthenticate()
        If (Session("username") Is Nothing Or Session("username") = "") Then
            Throw New PhoneException()
        End If
    End Sub

    Protected Function ConvertWhereListByStrings(ByVal ids() As Object) As ArrayList
        'Convert ID集合为Where集合
        If (ids.Length <= 0) Then
            Throw New Exception("PhonePage.ConvertWhereListByStrings中传入参数有误!")
        End If
        Dim whereList As New ArrayList
        Dim where As SqlWhereParam
        For i As Integer = 0 To ids.Length - 1
            ' The first ID opens the chain with Begin and every later one joins with Or; for
            ' example {3, 7} gives ID=3 (Begin), ID=7 (Or).
            If (i = 0) Then
                where = New SqlWhereParam("ID", ids(i), SqlWhereType.EQ, LogicType.Begin)
            Else
                where = New SqlWhereParam("ID", ids(i), SqlWhereType.EQ, LogicType.Or)
            End If
            whereList.Add(where)
        Next
        Return whereList
    End Function


End Class


'权限验证异常
Public NotInheritable Class PhoneException
    Inherits Exception
    Public Sub New()
        MyBase.New("用户权限不够,请先登录")
    End Sub
End Class
