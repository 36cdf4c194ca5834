Imports System.Data
Imports System.Collections

Imports Zenvanex.DAL

Public Class UserPage
    Inherits Page

    ''' <summary>
    ''' These are paging defaults for derived pages: no pages counted yet, CurrentPage starting at
    ''' 1, and 20 rows per page.
    ''' </summary>
    Protected PageCount As Integer = 0
    Protected CurrentPage As Integer = 1
    Protected PageSize As Integer = 20
    Protected DT_Data As DataTable

    Protected Overrides Sub OnPreInit(ByVal e As System.EventArgs)
        MyBase.OnPreInit(e)
        ' The base OnPreInit runs first. OnAuthenticate then runs unless
        ' Zenvanex.Web.Page.__AdminDebug is True, and this happens in PreInit, before controls are
        ' built.
        If Not (Zenvanex.Web.Page.__AdminDebug) Then
            Me.OnAuthenticate()
        End If
    End Sub

    ''' <summary>
    ''' 根据一组ID转换为筛选列表
    ''' </summary>
    ''' <param name="ids"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function ConvertWhereListByStrings(ByVal ids As Object()) As ArrayList

        ' An empty array throws here; a Nothing array fails earlier, with NullReferenceException
        ' on Length.
        If ids.Length <= 0 Then
            Throw New Exception("UserPage.ConvertWhereListByStrings中传入参数有误!")
        End If
        Dim whereList As New ArrayList
        For i As Integer = 0 To ids.Length - 1
            Dim sp As SqlWhereParam
            ' The first ID gets LogicType.开始 and every later one gets LogicType.Or. For ids {3, 7,
            ' 9}, the result is ID=3 (开始), ID=7 (Or), ID=9 (Or).
            If i = 0 Then
                sp = New SqlWhereParam("ID", ids(i), SqlWhereType.等于, LogicType.开始)
            Else
                sp = New SqlWhereParam("ID", ids(i), SqlWhereType.等于, LogicType.Or)
            End If
            whereList.Add(sp)
        Next
        Return whereList
    End Function

End Class
