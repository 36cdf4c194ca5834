Imports Zenvanex.DAL

''' <summary>
''' 后台管理页面基类：需登录且为管理员
''' </summary>
Public Class ManagePage
    Inherits UserPage

    ''' <summary>
    ''' 身份验证：未登录或不是管理员时抛出 UserException
    ''' </summary>
    Protected Overrides Sub OnAuthenticate()
        ' The base check runs first, so an anonymous visitor fails there before IsManager is read.
        MyBase.OnAuthenticate()
        If Not Me.User.IsManager Then
            Throw New UserException
        End If
    End Sub

    ''' <summary>
    ''' 根据一组ID转换为筛选列表 (field = a OR field = b ...)
    ''' </summary>
    Protected Function ConvertWhereListByStrings(ByVal ids As String(), ByVal field As String) As ArrayList
        ' Null or empty ids throw instead of giving an empty list.
        If ids Is Nothing OrElse ids.Length <= 0 Then
            Throw New Exception("ManagePage.ConvertWhereListByStrings中传入参数有误!")
        End If
        Dim whereList As New ArrayList
        For i As Integer = 0 To ids.Length - 1
            If i = 0 Then
                ' The first entry uses LogicType.NULL and each later one OR; ids {"3","7"} give
                ' two Equal params on field, the second joined by OR.
                whereList.Add(New SqlWhereParam(field, ids(i), SqlWhereType.Equal, LogicType.NULL))
            Else
                whereList.Add(New SqlWhereParam(field, ids(i), SqlWhereType.Equal, LogicType.OR))
            End If
        Next
        Return whereList
    End Function

End Class
