Imports Zenvanex.Analysis
Imports Zenvanex.Analysis.DataBind.Items
Imports Zenvanex.DAL

Partial Public Class User
    Inherits Web.UserMasterBase


    ''' <summary>
    ''' Name of the user whose page is shown; every query and label below uses it, so it must be set
    ''' in Init before Load runs.
    ''' </summary>
    Private _UserName As String
    Protected UserImg As String
    Public indexPath, searchPath, channelsPath As String


    ''' <summary>
    ''' Picks the user in this order: the UserName request parameter, else __AdminName when
    ''' __AdminDebug is on, else the signed-in identity's name.
    ''' </summary>
    Private Sub Page_Init1(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init

        _UserName = Request.Params("UserName")

        If ZenvaNex.String.IsNullOrEmpty(_UserName) Then
            If __AdminDebug Then
                _UserName = __AdminName
            Else
                _UserName = Page.User.Identity.Name
            End If
        End If


        ' Public so the master's markup can read the navigation paths.
        indexPath = PathCollection.Index
        searchPath = PathCollection.Search
        channelsPath = PathCollection.Channels
    End Sub

    ''' <summary>
    ''' Data is bound only on the first request; on postbacks the label and repeaters are not
    ''' refilled here.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Not IsPostBack Then
            DataBind()

            friendData()
            VisitListData()
        End If

    End Sub

    ''' <summary>
    ''' Replaces the base binding: HTML-encodes the name before it reaches the label and stores the
    ''' avatar path in UserImg for the markup.
    ''' </summary>
    Public Overrides Sub DataBind()
        lblName.Text = Server.HtmlEncode(_UserName)
        UserImg = GetUserImgByUserName(_UserName)
    End Sub

    ''' <summary>
    ''' Each count method builds a single equality filter on the current user and returns the
    ''' provider's row count.
    ''' </summary>
    Public Function getAmlCountByName() As Integer
        Dim count As Integer = 0

        Dim listParam As New ArrayList

        Dim where1 As New SqlWhereParam("UserName", _UserName, SqlWhereType.Equals, LogicType.And)

        listParam.Add(where1)

        count = BLL.MediaAlbums.Provider.MediaAlbumsService.GetCount(listParam)

        Return count
    End Function

    Public Sub friendData()
        Dim listParam As New ArrayList

        Dim where1 As New SqlWhereParam("UserName", _UserName, SqlWhereType.Equals, LogicType.And)

        listParam.Add(where1)

        ' At most 8 friend rows, ordered by UserName descending.
        repFriend.DataSource = BLL.UserFriend.Provider.UserFriends.SelectTop(8, listParam, "UserName DESC")
        repFriend.DataBind()
    End Sub

    Public Sub VisitListData()
        Dim listParam As New ArrayList

        ' Visits are matched on HostName, so this lists who visited this user, newest first, up to
        ' 8.
        Dim where1 As New SqlWhereParam("HostName", _UserName, SqlWhereType.Equals, LogicType.And)
        listParam.Add(where1)

        repVisitList.DataSource = BLL.Visit.Provider.Visits.SelectTop(8, listParam, "VisitTime DESC")
        repVisitList.DataBind()

    End Sub

    Public Function getMediaCountByName() As Integer
        Dim count As Integer = 0

        Dim listParam As New ArrayList

        Dim where1 As New SqlWhereParam("UserName", _UserName, SqlWhereType.Equals, LogicType.And)

        listParam.Add(where1)

        count = BLL.Media.Provider.Medias.GetCount(listParam)

        Return count
    End Function

    Public Function getMessCountByName() As Integer
        Dim count As Integer = 0

        Dim listParam As New ArrayList

        ' Counts messages where this user is the receiver, not the sender.
        Dim where1 As New SqlWhereParam("ReceiveUserName", _UserName, SqlWhereType.Equals, LogicType.And)

        listParam.Add(where1)

        count = BLL.Message.Provider.Messages.GetCount(listParam)

        Return count
    End Function

    Public Function GetUserImgByUserName(ByVal username As String) As String
        Return BLL.User.Provider.Users.GetUserImgPathByUserName(username)
    End Function


    Private Sub LinkButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButton1.Click
        ' Logs out first, then redirects to Errors.aspx with v=3, the login path as return URL and
        ' a logout message.
        Web.Passport.Provider.Logout()
        Response.Redirect("~/Errors.aspx?v=3&returnurl=" & PathCollection.Login & "&msg=成功退出!")
    End Sub
End Class
