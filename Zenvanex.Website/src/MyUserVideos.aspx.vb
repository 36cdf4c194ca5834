Imports Zenvanex.Web
Imports Zenvanex.BLL
Imports Zenvanex.BLL.Media
Imports Zenvanex.BLL.MediaAlbums
Imports Zenvanex.BLL.UserAskDepartment
Imports Zenvanex.DAL

Public Class MyUserVideos
    Inherits Zenvanex.Web.UserPage

    Protected WithEvents Repeater1 As Global.System.Web.UI.WebControls.Repeater
    Protected WithEvents page2 As PageControl

    Public status As String
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Exposes DelMedia, IsUserBest and IsUserTop to client script on every load.
        Ajax.Utility.RegisterTypeForAjax(GetType(MyUserVideos))
        If Not Page.IsPostBack Then
            DataBind()
        End If
    End Sub
    ''' <summary>
    ''' Lists the user's media, 4 per page, newest UploadDate first, with PageCount filled by the
    ''' fetch for the pager.
    ''' </summary>
    Private Sub DataBind()
        page2._urlPageIndexName = "page"
        page2._pageSize = 3
        If Common.q("page").Length > 0 Then CurrentPage = Common.q("page")
        Dim userName As String = User.Identity.Name
        If Zenvanex.Web.Page.__AdminDebug Then
            userName = Zenvanex.Web.Page.__AdminName
        End If
        Dim list As New ArrayList
        list.Add(New Zenvanex.DAL.SqlWhereParam("UserName", userName, Zenvanex.DAL.SqlWhereType.Equal, Zenvanex.DAL.LogicType.None))
        DT_Data = Zenvanex.BLL.Media.Provider.Medias.GetPageInstanceByWhereList(CurrentPage, 4, PageCount, list, "UploadDate DESC")
        page2.PageCount = PageCount
        Repeater1.DataSource = DT_Data
        Repeater1.DataBind()
    End Sub
    ''' <summary>
    ''' Loads the media and deletes it only if it exists and its UserName equals the caller's (or
    ''' the admin debug name); otherwise it returns False.
    ''' </summary>
    <Ajax.AjaxMethod()> _
    Public Function DelMedia(ByVal mediaID As Integer) As Boolean
        Dim mediaData As Zenvanex.BLL.Media.Media = Zenvanex.BLL.Media.Provider.NewMedia()
        Dim userName As String = System.Web.HttpContext.Current.User.Identity.Name
        If Zenvanex.Web.Page.__AdminDebug Then
            userName = Zenvanex.Web.Page.__AdminName
        End If
        mediaData.ID = mediaID
        Zenvanex.BLL.Media.Provider.Medias.Data = mediaData
        ' OrElse skips the owner comparison when the select fails, because mediaData then holds no
        ' loaded UserName.
        If Not Zenvanex.BLL.Media.Provider.Medias.SelectSingleInstance OrElse mediaData.UserName <> userName Then
            Return False
        End If
        Return Zenvanex.BLL.Media.Provider.Medias.DeleteInstance(True)
    End Function
    ''' <summary>
    ''' Loads the media and sets UserBest to True before updating; there is no path here that clears
    ''' the flag, and a missing ID returns False.
    ''' </summary>
    <Ajax.AjaxMethod()> _
    Public Function IsUserBest(ByVal mediaID As Integer) As Boolean
        Dim mediaData As Zenvanex.BLL.Media.Media = Zenvanex.BLL.Media.Provider.NewMedia()
        mediaData.ID = mediaID
        Zenvanex.BLL.Media.Provider.Medias.Data = mediaData
        If Zenvanex.BLL.Media.Provider.Medias.SelectSingleInstance Then
            mediaData.UserBest = True
            Zenvanex.BLL.Media.Provider.Medias.Data = mediaData
            Return Zenvanex.BLL.Media.Provider.Medias.UpdateInstance(True)
        Else
         Return False
        End If
    End Function
    ''' <summary>
    ''' Same load-then-update sequence as IsUserBest, but it sets UserTop.
    ''' </summary>
    <Ajax.AjaxMethod()> _
    Public Function IsUserTop(ByVal mediaID As Integer) As Boolean
        Dim mediaData As Zenvanex.BLL.Media.Media = Zenvanex.BLL.Media.Provider.NewMedia()
        mediaData.ID = mediaID
        Zenvanex.BLL.Media.Provider.Medias.Data = mediaData
        If Zenvanex.BLL.Media.Provider.Medias.SelectSingleInstance Then
            mediaData.UserTop = True
            Zenvanex.BLL.Media.Provider.Medias.Data = mediaData
            Return Zenvanex.BLL.Media.Provider.Medias.UpdateInstance(True)
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Maps the review and conversion flags to a label and also stores it in the public status
    ''' field: approved gives "reviewed"; not approved and converted gives "not reviewed"; not
    ''' approved and not converted gives "converting".
    ''' </summary>
    Public Function getStatus(ByVal isApp As Boolean, ByVal isConv As Boolean) As String
        status = ""
        If Not isApp Then
            status = "未审核"
            If isConv Then
                status = "未审核"
            Else
                status = "转换中"
            End If
        Else
            status = "已审核"
        End If
        Return status
    End Function
    ''' <summary>
    ''' Returns a real page link only when the media is both approved and converted; for example
    ''' isapp True with isConv False gives "#".
    ''' </summary>
    Public Function getUrl(ByVal id As String, ByVal isapp As Boolean, ByVal isConv As Boolean) As String
        If isapp = False Or isConv = False Then
            Return "#"
        Else
            Return Output.Items.Cache_New.GetPagePath(id.ToString, False)
        End If
    End Function
    ''' <summary>
    ''' For approved media the image path comes from the bound row's ID through Eval, so this works
    ''' only while Repeater1 binds an item; unapproved media get the placeholder image.
    ''' </summary>
    Public Function getImgUrl(ByVal id As String, ByVal isapp As Boolean) As String
        If isapp Then
            Return Output.Items.Cache_New.GetImgPath(Eval("ID").ToString, False)
        Else
            Return "/Skins/default/images/nothing.jpg"
        End If
    End Function
End Class
