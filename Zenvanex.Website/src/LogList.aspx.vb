' Lists log entries a page at a time in Repeater1, newest first, and deletes one or many of them
' through Ajax methods. DataBind takes the page number from the "page" query value and passes an
' empty where list, so no filter applies.
Imports Zenvanex.Web
Imports ZenvaNex
Imports Zenvanex.BLL
Imports Zenvanex.DAL
Imports Zenvanex.BLL.Log
Imports Provider = Zenvanex.BLL.Log.Provider
Imports Ajax

Partial Public Class LogList
    Inherits Zenvanex.Web.ManagePage

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Lets client script call DelLog and DelLogs.
        Ajax.Utility.RegisterTypeForAjax(GetType(LogList))
        If Not Me.Page.IsPostBack Then
            Me.DataBind()
        End If

    End Sub

    ''' <summary>
    ''' 总数据绑定
    ''' </summary>
    Private Sub DataBind()
        Page2._urlPageIndexName = "page"
        Page2._pageSize = Me.PageSize
        If Common.q("page").Length > 0 Then
            ' CInt throws on a page value that is not numeric.
            Me.CurrentPage = CInt(Common.q("page"))
        End If
        Dim _wherelist As New ArrayList
        ' PageCount is read after this call and handed to the pager Page2.
        DT_Data = Provider.Logs.GetPageInstanceByWhereList(Me.CurrentPage, Me.PageSize, Me.PageCount, _wherelist, "CreationDate DESC")
        Page2.PageCount = Me.PageCount
        Me.Repeater1.DataSource = DT_Data
        Me.Repeater1.DataBind()
    End Sub

    ''' <summary>
    ''' 删除单个
    ''' </summary>
    <AjaxMethod()> _
    Public Function DelLog(ByVal logID As String) As Boolean
        ' Nothing or an empty ID returns False; a string that is not a GUID makes the Guid
        ' constructor throw.
        If logID Is Nothing Or logID = "" Then
            Return False
        End If
        Dim C_Log As BLL.Log.Log = Provider.NewLog()
        C_Log.ID = New Guid(logID)
        Provider.Logs.Data = C_Log
        Return Provider.Logs.DeleteInstance(True)
    End Function

    ''' <summary>
    ''' 删除多条
    ''' </summary>
    <AjaxMethod()> _
    Public Function DelLogs(ByVal logIDs As String()) As Boolean
        ' A null or empty array returns False without touching the data.
        If logIDs Is Nothing OrElse logIDs.Length = 0 Then
            Return False
        End If
        Dim C_Log As BLL.Log.Log = Provider.NewLog()
        Provider.Logs.Data = C_Log
        Return Provider.Logs.DeletesIntance(ConvertWhereListByStrings(logIDs, "ID"), True)
    End Function
End Class
