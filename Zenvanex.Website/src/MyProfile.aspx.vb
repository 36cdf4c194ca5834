Imports Zenvanex.Web
Imports Zenvanex.BLL
Imports Zenvanex.BLL.Pack
Imports Zenvanex.DAL

Public Class MyProfile
    Inherits Zenvanex.Web.UserPage

    Protected WithEvents Repeater1 As Global.System.Web.UI.WebControls.Repeater
    Protected WithEvents page2 As PageControl

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Registered on every load so the AjaxMethod function Delpa can be called from client
        ' script.
        Ajax.Utility.RegisterTypeForAjax(GetType(MyProfile))
        If Not Page.IsPostBack Then
            DataBind()
        End If
    End Sub
    ''' <summary>
    ''' Lists the current user's packs, 12 per page, newest CreationDate first; PageCount is read
    ''' after the fetch, so the call sets it before the pager gets it.
    ''' </summary>
    Private Sub DataBind()
        page2._urlPageIndexName = "page"
        page2._pageSize = 3
        ' The "page" query string selects the page; without it CurrentPage keeps its default.
        If Common.q("page").Length > 0 Then CurrentPage = Common.q("page")
        Dim userName As String = User.Identity.Name
        If Zenvanex.Web.Page.__AdminDebug Then
            userName = Zenvanex.Web.Page.__AdminName
        End If
        Dim list As New ArrayList
        list.Add(New Zenvanex.DAL.SqlWhereParam("UserName", userName, Zenvanex.DAL.SqlWhereType.Equal, Zenvanex.DAL.LogicType.None))
        DT_Data = Zenvanex.BLL.Pack.Provider.Packs.GetPageInstanceByWhereList(CurrentPage, 12, PageCount, list, "CreationDate DESC")
        page2.PageCount = PageCount
        Repeater1.DataSource = DT_Data
        Repeater1.DataBind()
    End Sub
    ''' <summary>
    ''' Deletes a pack only if a row with this ID and the caller's user name exists; otherwise it
    ''' returns False without deleting, and an id that is not a Guid throws.
    ''' </summary>
    <Ajax.AjaxMethod()> _
    Public Function Delpa(ByVal id As String) As Boolean
        Dim pac As Zenvanex.BLL.Pack.Pack = Zenvanex.BLL.Pack.Provider.NewPack()
        pac.ID = New Guid(id)
        Dim userName As String = User.Identity.Name
        If Zenvanex.Web.Page.__AdminDebug Then
            userName = Zenvanex.Web.Page.__AdminName
        End If
        Dim ownList As New ArrayList
        ownList.Add(New Zenvanex.DAL.SqlWhereParam("ID", pac.ID, Zenvanex.DAL.SqlWhereType.Equal, Zenvanex.DAL.LogicType.None))
        ownList.Add(New Zenvanex.DAL.SqlWhereParam("UserName", userName, Zenvanex.DAL.SqlWhereType.Equal, Zenvanex.DAL.LogicType.And))
        If Zenvanex.BLL.Pack.Provider.Packs.GetCount(ownList) = 0 Then Return False
        ' Data is set right before DeleteInstance because the shared Packs service deletes
        ' whatever its Data holds.
        Zenvanex.BLL.Pack.Provider.Packs.Data = pac
        Return Zenvanex.BLL.Pack.Provider.Packs.DeleteInstance(True)
    End Function
End Class
