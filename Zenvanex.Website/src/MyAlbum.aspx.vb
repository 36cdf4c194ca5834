Imports Zenvanex.BLL.MediaAlbums
Imports Zenvanex.BLL.HDMediaAlbums
Imports Zenvanex.BLL.MediaChannels
Imports Zenvanex.BLL.Media
Imports Zenvanex.BLL
Imports Zenvanex.DAL
Imports Zenvanex.Web
Public Class MyAlbum
    Inherits Zenvanex.Web.UserPage
    ''' <summary>
    ''' The channel service is created with each page instance and is used only by the non-HD branch
    ''' of getChanNameByID.
    ''' </summary>
    Dim chanService As MediaChannelsService = Zenvanex.BLL.MediaChannels.Provider.MediaChannelsService
    ''' <summary>
    ''' The field resets to False on every request. DataBind sets it before Repeater1.DataBind, so
    ''' anything that runs during binding, such as getChanNameByID, sees the chosen album kind.
    ''' </summary>
    Public isHd As Boolean = False
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Ajax.Utility.RegisterTypeForAjax(GetType(MyAlbum))

        If (Not Page.IsPostBack()) Then
            DataBind()
        End If
    End Sub

    Private Sub DataBind()
        page2._urlPageIndexName = "page"
        page2._pageSize = 3
        ' An empty value keeps CurrentPage as it is, and a non-numeric one makes CInt throw.
        If (Web.Common.Q("page").Length > 0) Then
            CurrentPage = CInt(Web.Common.Q("page"))
        End If
        ' CBool accepts "true" or "false" in any case and numeric strings, where "0" gives False.
        ' Any other text throws.
        If (Web.Common.Q("ishd").Length) > 0 Then
            isHd = CBool(Web.Common.Q("ishd"))
        End If

        Dim userName As String = User.Identity.Name
        If __AdminDebug Then
            userName = __AdminName
        End If

        Dim whereParamList As New ArrayList
        whereParamList.Add(New SqlWhereParam("UserName", userName))
        ' Both branches query the same way, by the user's name, 4 per page and newest CreateDate
        ' first. They differ only in whether HD or standard albums are read.
        If isHd Then
            DT_Data = Zenvanex.BLL.HDMediaAlbums.Provider.HDMediaAlbumsService.GetPageInstanceByWhereList(CurrentPage, 4, PageCount, whereParamList, "CreateDate DESC")

        Else
            DT_Data = Zenvanex.BLL.MediaAlbums.Provider.MediaAlbumsService.GetPageInstanceByWhereList(CurrentPage, 4, PageCount, whereParamList, "CreateDate DESC")

        End If
        page2.PageCount = PageCount
        Repeater1.DataSource = DT_Data
        Repeater1.DataBind()
    End Sub

    ''' <summary>
    ''' The lookup fills a new entity's ID, assigns it as the service's Data, calls
    ''' SelectSingleInstance and then reads Name from that same object. It therefore depends on the
    ''' select populating the object it was given. A malformed id makes New Guid throw.
    ''' </summary>
    Public Function getChanNameByID(ByVal id As String) As String
        If isHd Then
            Dim hdc As Zenvanex.BLL.HDMediaChannels.HDMediaChannels = Zenvanex.BLL.HDMediaChannels.Provider.NewHDMediaChannels
            hdc.ID = New Guid(id)
            Zenvanex.BLL.HDMediaChannels.Provider.HDMediaChannelsService.Data = hdc
            Zenvanex.BLL.HDMediaChannels.Provider.HDMediaChannelsService.SelectSingleInstance()
            Return hdc.Name
        End If
        Dim chan As Zenvanex.BLL.MediaChannels.MediaChannels = Zenvanex.BLL.MediaChannels.Provider.NewMediaChannels
        chan.ID = New Guid(id)
        chanService.Data = chan
        chanService.SelectSingleInstance()
        Return chan.Name
    End Function

    ''' <summary>
    ''' The isHd parameter shadows the page field, so the caller decides which table is used. An
    ''' album is deleted only when it belongs to the caller and holds no media.
    ''' </summary>
    <Ajax.AjaxMethod()> _
    Public Function DelAlm(ByVal id As String, ByVal isHd As Boolean) As Boolean
        Dim userName As String = User.Identity.Name
        If __AdminDebug Then
            userName = __AdminName
        End If
        Dim ownList As New ArrayList
        ownList.Add(New SqlWhereParam("ID", id))
        ' ID and UserName are joined with And. A count of 0 means the album does not exist or
        ' belongs to someone else, and either way the method returns False.
        ownList.Add(New SqlWhereParam("UserName", userName, SqlWhereType.Equal, LogicType.And))
        If If(isHd, Zenvanex.BLL.HDMediaAlbums.Provider.HDMediaAlbumsService.GetCount(ownList), Zenvanex.BLL.MediaAlbums.Provider.MediaAlbumsService.GetCount(ownList)) = 0 Then
            Return False
        End If

        Dim meds As New DataTable
        Dim whereList As New ArrayList
        whereList.Add(New SqlWhereParam("AlbumID", id))
        ' Only the ID column is selected because just the row count matters. Any media row in the
        ' album blocks the delete.
        meds = If(isHd, Zenvanex.BLL.HDMedia.Provider.HDMedias.SelectsInstance(whereList, "ID"), Zenvanex.BLL.Media.Provider.Medias.SelectsInstance(whereList, "ID"))

        If meds.Rows.Count > 0 Then
            Return False
        End If

        ' The delete works like the lookup: a new entity carrying only the ID becomes Data, and
        ' the result of DeleteInstance(True) goes back to the client.
        If isHd Then
            Dim hdalm As Zenvanex.BLL.HDMediaAlbums.HDMediaAlbums = Zenvanex.BLL.HDMediaAlbums.Provider.NewHDMediaAlbums
            hdalm.ID = New Guid(id)
            Zenvanex.BLL.HDMediaAlbums.Provider.HDMediaAlbumsService.Data = hdalm
            Return Zenvanex.BLL.HDMediaAlbums.Provider.HDMediaAlbumsService.DeleteInstance(True)
        Else
            Dim alm As Zenvanex.BLL.MediaAlbums.MediaAlbums = Zenvanex.BLL.MediaAlbums.Provider.NewMediaAlbums
            alm.ID = New Guid(id)
            Zenvanex.BLL.MediaAlbums.Provider.MediaAlbumsService.Data = alm
            Return Zenvanex.BLL.MediaAlbums.Provider.MediaAlbumsService.DeleteInstance(True)
        End If

    End Function
End Class
