' Renders a paged management list of media records in a Repeater, filtered by a numeric mode
' carried in the "sele" parameter. On the first request, Page_Load fills the channel list,
' restores the filter controls from the parameters and runs DataBind, which picks a filter (a
' where list from getWhereList, or fixed SQL for mode 7) and loads one page into DT_Data. The
' server-side click handlers never filter directly; each redirects back to this page with new
' parameters, so every filter change is a fresh first request. Repeater1_ItemDataBound reads the
' same DT_Data rows and writes onclick script that calls the AjaxMethod functions registered in
' Page_Load. The bulk functions follow a shared order: assign a new record as the provider's Data,
' set one field on that record, then call UpdatesInstance with an ID where list.
Imports System.Security.Permissions
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Ajax
Imports Zenvanex.Web
Imports Zenvanex.BLL
Imports Zenvanex.BLL.Media

Public Class MediaList
    Inherits Zenvanex.Web.ManagePage

    ''' <summary>
    ''' Filter mode from 0 to 7, read from "sele" in DataBind. The click handlers set it only to
    ''' build their redirect URL. The redirect starts a new request, so the value does not carry
    ''' over.
    ''' </summary>
    Dim selectStatic As Int32 = 0

    ''' <summary>
    ''' Channel service used only by getChanNameByid.
    ''' </summary>
    Dim Chans As Zenvanex.BLL.MediaChannels.MediaChannelsService = BLL.MediaChannels.Provider.MediaChannelsService

    ''' <summary>
    ''' Registering the page type makes its AjaxMethod functions callable from the onclick script
    ''' written in ItemDataBound. hdDataBind must run before xiaLaDataBind so the channel value
    ''' being selected is already among the dropdown items.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Ajax.Utility.RegisterTypeForAjax(GetType(MediaList))
        If Page.IsPostBack = False Then
            Call hdDataBind()
            Call xiaLaDataBind()
            Call DataBind()

        End If
    End Sub

    Private Sub DataBind()
        ' The pager builds its links with "page", the same key DataBind reads below to get
        ' CurrentPage; when the key is absent, the first page is shown.
        Me.Page2._urlPageIndexName = "page"
        Me.Page2._pageSize = Me.PageSize
        If q("page").Length > 0 Then
            Me.CurrentPage = Common.q("page")
        Else
            Me.CurrentPage = 1
        End If

        Dim wheres As New ArrayList
        Dim ID As Integer
        Dim Name, UserName, HdId, sql As String

        ' With no "sele" value the mode is 0, which lists every record with no condition.
        If q("sele").Length > 0 Then
            selectStatic = q("sele")
        Else
            selectStatic = 0
        End If

        ' The mode chooses the filter: 1 approval state, 2 IsBest, 3 name or user search, 4
        ' channel, 5 not converted, 6 MediaType 2, 7 a fixed query on the convert table. If a
        ' mode's required parameter is missing, wheres stays the empty list created above, so all
        ' rows are listed.
        Select Case selectStatic
            Case 0
                wheres = New ArrayList
            Case 1
                If q("IsApp").Length > 0 Then
                    wheres = getWhereList(selectStatic, q("IsApp"), Nothing, Nothing, Nothing, Nothing, False)
                End If
            Case 2
                wheres = getWhereList(selectStatic, Nothing, Nothing, Nothing, Nothing, Nothing, False)
            Case 3
                If q("userOrName").Length > 0 Then
                    ' userOrName 0 means a search by media name; any other number means a search
                    ' by user name. For example, userOrName=0&name=abc filters Name by "abc".
                    ID = q("userOrName")
                    If ID = 0 Then
                        If q("name").Length > 0 Then
                            Name = q("name")
                            wheres = getWhereList(selectStatic, Nothing, ID, Name, Nothing, Nothing, False)
                        End If
                    Else
                        If q("user").Length > 0 Then
                            UserName = q("user")
                            wheres = getWhereList(selectStatic, Nothing, ID, Nothing, UserName, Nothing, False)
                        End If
                    End If
                End If
            Case 4
                If q("hdId").Length > 0 Then
                    ' "0" is the value of the "全部频道" item added in hdDataBind, so choosing it
                    ' clears the channel filter.
                    If q("hdId").ToString = "0" Then
                        wheres = New ArrayList
                    Else
                        HdId = q("hdId")
                        wheres = getWhereList(selectStatic, Nothing, Nothing, Nothing, Nothing, HdId, False)
                    End If
                End If
            Case 5
                wheres = getWhereList(selectStatic, Nothing, Nothing, Nothing, Nothing, Nothing, False)
            Case 6
                wheres = getWhereList(selectStatic, Nothing, Nothing, Nothing, Nothing, Nothing, False)
            Case 7
                ' Mode 7 skips the where list and passes raw SQL for rows whose ID2 has a convert
                ' record with IsConverted=2 and IsHD=0. ItemDataBound labels convert state 2 as
                ' "转换中".
                sql = "select * from dbo.DT_Media_List where ID2 in (select ID from dbo.DT_Media_Convert where IsConverted=2 and IsHD=0)"
                DT_Data = Zenvanex.BLL.Media.Provider.Medias.GetPageInstanceBySql(sql, CurrentPage, PageSize, PageCount)
        End Select

        ' This guard keeps the mode 7 result from being replaced by the where-list query.
        If Not selectStatic = 7 Then
            DT_Data = Zenvanex.BLL.Media.Provider.Medias.GetPageInstanceByWhereList(CurrentPage, PageSize, PageCount, wheres, "UploadDate DESC")
        End If
        ' PageCount is passed into the paging call above and then copied to the pager, so the
        ' pager reflects the count for the current filter.
        Me.Page2.PageCount = Me.PageCount

        ' ItemDataBound looks up rows in DT_Data by item index, so the repeater must be bound to
        ' this same table.
        Me.Repeater1.DataSource = DT_Data
        Me.Repeater1.DataBind()

    End Sub

    '''<summary>
    '''删除单个媒体
    '''</summary>
    '''<param name="mediaID"></param>
    '''<returns></returns>
    '''<remarks></remarks>
    <AjaxMethod()> _
   Public Function DelMedia(mediaID As Integer) As Boolean
        ' Only the ID is set on a new record. After it is assigned as Data, DeleteInstance's
        ' boolean is returned to the client unchanged.
        Dim medi As Zenvanex.BLL.Media.Media =
            Zenvanex.BLL.Media.Provider.NewMedia
        medi.ID = mediaID
        Zenvanex.BLL.Media.Provider.Medias.Data = medi
        Return Zenvanex.BLL.Media.Provider.Medias.DeleteInstance(True)
    End Function

    ''' <summary>
    ''' 删除多个
    ''' </summary>
    ''' <param name="mediaIDs">媒体的id集合</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <AjaxMethod()> _
    Public Function DelMedias(mediaIDs As String()) As Boolean
        Dim result As Integer = 0
        ' A null or empty array returns False before any provider call is made.
        If mediaIDs Is Nothing OrElse mediaIDs.Length = 0 Then
            Return False
        End If
        Dim medi As Zenvanex.BLL.Media.Media = BLL.Media.Provider.NewMedia
        Zenvanex.BLL.Media.Provider.Medias.Data = medi
        ' The IDs are turned into a where list on the "ID" column. The integer result decides the
        ' return value: 0 gives False and any other number gives True.
        result = Zenvanex.BLL.Media.Provider.Medias.DeletesIntance(ConvertWhereListByStrings(mediaIDs, "ID"), True)

        If result = 0 Then
            Return False
        Else : Return True
        End If
    End Function

    '''<summary>
    '''媒体审核/更新状态
    '''</summary>
    '''<param name="ID"></param>
    '''<param name="lock"></param>
    '''<returns></returns>
    '''<remarks></remarks>
    <AjaxMethod()> _
    Public Function isappMedia(ID As String, Optional lock As Boolean = True) As Boolean
        ' A null or empty ID returns False without calling the provider.
        If ID Is Nothing Or ID = "" Then
            Return False
        End If
        ' lock True approves and False withdraws approval. The status links pass false for
        ' approved rows and true for pending ones.
        Return Zenvanex.BLL.Media.Provider.Medias.ApprovedMedia(ID, lock)
    End Function

    '''<summary>
    '''审核多个
    '''</summary>
    '''<param name="mediaIDs">id集合</param>
    '''<param name="lock"></param>
    '''<returns></returns>
    '''<remarks></remarks>
    <AjaxMethod()> _
    Public Function isappsMedia(mediaIDs As String(), Optional lock As Boolean = True) As Boolean
        ' The bulk form of isappMedia, also used by Converteds with lock False. IsApproved is set
        ' on the record after it becomes Data and before UpdatesInstance runs.
        Dim result As Integer = 0
        If mediaIDs Is Nothing OrElse mediaIDs.Length = 0 Then
            Return False
        End If
        Dim Media As Zenvanex.BLL.Media.Media =
            Zenvanex.BLL.Media.Provider.NewMedia
        Zenvanex.BLL.Media.Provider.Medias.Data = Media
        Media.IsApproved = lock
        result = Zenvanex.BLL.Media.Provider.Medias.UpdatesInstance(ConvertWhereListByStrings(mediaIDs, "ID"), True)
        If result = 0 Then
            Return False
        Else : Return True
        End If
    End Function

    ''' <summary>
    ''' Sets the single-row recommendation through Medias.IsBest. The row link passes the opposite
    ''' of the row's current UserBest value.
    ''' </summary>
    <AjaxMethod()> _
    Public Function isBest(ID As String, Optional best As Boolean = True) As Boolean
        If ID Is Nothing Or ID = "" Then
            Return False
        End If
        Return Zenvanex.BLL.Media.Provider.Medias.IsBest(ID, best)
    End Function

    '''<summary>
    '''推荐多个
    '''</summary>
    '''<param name="mediaIDs">id集合</param>
    '''<param name="lock"></param>
    '''<returns></returns>
    '''<remarks></remarks>
    <AjaxMethod()> _
    Public Function isBestsMedia(mediaIDs As String(), Optional lock As Boolean = True) As Boolean
        ' Sets UserBest to lock on every row whose ID is in the array. The return is False only
        ' when the update result is 0.
        Dim result As Integer = 0
        If mediaIDs Is Nothing OrElse mediaIDs.Length = 0 Then
            Return False
        End If
        Dim Media As Zenvanex.BLL.Media.Media =
            Zenvanex.BLL.Media.Provider.NewMedia
        Zenvanex.BLL.Media.Provider.Medias.Data = Media
        Media.UserBest = lock
        result = Zenvanex.BLL.Media.Provider.Medias.UpdatesInstance(ConvertWhereListByStrings(mediaIDs, "ID"), True)
        If result = 0 Then
            Return False
        Else : Return True
        End If
    End Function

    ''' <summary>
    ''' Sets the single-row top flag. The row link passes false when UserTop is already set and true
    ''' when it is not.
    ''' </summary>
    <AjaxMethod()> _
    Public Function UserTop(ID As String, Optional top As Boolean = True) As Boolean
        If ID Is Nothing Or ID = "" Then
            Return False
        End If
        Return Zenvanex.BLL.Media.Provider.Medias.UserTop(ID, top)
    End Function

    '''<summary>
    '''顶置多个
    '''</summary>
    '''<param name="mediaIDs">id集合</param>
    '''<param name="lock"></param>
    '''<returns></returns>
    '''<remarks></remarks>
    <AjaxMethod()> _
    Public Function UserTops(mediaIDs As String(), Optional lock As Boolean = True) As Boolean
        ' Sets UserTop to lock for all listed IDs, using the same Data-then-field-then-update
        ' order as the other bulk methods.
        Dim result As Integer = 0
        If mediaIDs Is Nothing OrElse mediaIDs.Length = 0 Then
            Return False
        End If
        Dim Media As Zenvanex.BLL.Media.Media =
            Zenvanex.BLL.Media.Provider.NewMedia
        Zenvanex.BLL.Media.Provider.Medias.Data = Media
        Media.UserTop = lock
        result = Zenvanex.BLL.Media.Provider.Medias.UpdatesInstance(ConvertWhereListByStrings(mediaIDs, "ID"), True)
        If result = 0 Then
            Return False
        Else : Return True
        End If
    End Function

    <AjaxMethod()> _
    Public Function Converted(id As String) As Boolean

        ' An empty id returns False before either the convert or the approval call runs.
        If id Is Nothing Or id = "" Then
            Return False
        End If
        ' The "转换失败" link passes the row's ID2 here: the convert row has that ID, the media is
        ' approved by its own ID. The returned boolean comes from the approval call.
        Zenvanex.BLL.Convert.Provider.MediaConverts.Converted(id)
        Return isappMedia(Zenvanex.BLL.Media.Provider.Medias.GetMediaById2(id).ID)
    End Function

    ''' <summary>
    ''' Takes media IDs. It withdraws their approval first, then replaces each array element with
    ''' that media's ID2, then sets IsConverted 0 on the convert rows with those IDs. The approval
    ''' step must come before the loop, because the loop overwrites the array in place. For example,
    ''' ["5","9"] unapproves media 5 and 9, and then their ID2 values match the convert rows, which
    ''' the list will show as "未转换". The return value reflects only the convert update.
    ''' </summary>
    <AjaxMethod()> _
    Public Function Converteds(mediaIDs As String(), Optional lock As Boolean = True) As Boolean
        Dim result As Integer = 0
        If mediaIDs Is Nothing OrElse mediaIDs.Length = 0 Then
            Return False
        End If
        Dim ids As String() = mediaIDs
        isappsMedia(mediaIDs, False)
        For i As Int32 = 0 To mediaIDs.Length - 1
            mediaIDs(i) = Zenvanex.BLL.Media.Provider.Medias.GetID2ByID(mediaIDs(i))
        Next
        Dim cmed As Zenvanex.BLL.Convert.MediaConvert = Zenvanex.BLL.Convert.Provider.NewMediaConvert
        Zenvanex.BLL.Convert.Provider.MediaConverts.Data = cmed
        cmed.IsConverted = 0
        result = Zenvanex.BLL.Convert.Provider.MediaConverts.UpdatesInstance(ConvertWhereListByStrings(mediaIDs, "ID"), True)
        If result = 0 Then
            Return False
        Else : Return True
        End If
    End Function

    ''' <summary>
    ''' The handlers below share one pattern: redirect with the mode and its parameters, and let
    ''' DataBind apply the filter on the new request.
    ''' </summary>
    Protected Sub LBAll_Click(sender As Object, e As EventArgs) Handles LBAll.Click
        selectStatic = 0
        Response.Redirect("/Management/Media/MediaList.aspx?sele=" & selectStatic)
    End Sub

    ''' <summary>
    ''' getWhereList matches only the exact text "true", so "IsApp=false" yields the not-approved
    ''' filter.
    ''' </summary>
    Protected Sub LBIsAppNot_Click(sender As Object, e As EventArgs) Handles LBIsAppNot.Click
        selectStatic = 1
        Response.Redirect("/Management/Media/MediaList.aspx?sele=" & selectStatic & "&IsApp=false")
    End Sub

    Protected Sub LBIsAppYes_Click(sender As Object, e As EventArgs) Handles LBIsAppYes.Click
        selectStatic = 1
        Response.Redirect("/Management/Media/MediaList.aspx?sele=" & selectStatic & "&IsApp=true")
    End Sub

    Protected Sub LBIsBest_Click(sender As Object, e As EventArgs) Handles LBIsBest.Click
        selectStatic = 2
        Response.Redirect("/Management/Media/MediaList.aspx?sele=" & selectStatic)
    End Sub

    ''' <summary>
    ''' DrpWhere value 0 searches by name and 1 by user name. The text box content goes into the URL
    ''' and xiaLaDataBind puts it back in the box. Any other value matches no case, so no redirect
    ''' happens.
    ''' </summary>
    Protected Sub imgSumbit_Click(sender As Object, e As ImageClickEventArgs) Handles imgSumbit.Click
        selectStatic = 3
        Select Case System.Convert.ToInt32(DrpWhere.SelectedValue)
            Case 0
                Response.Redirect("/Management/Media/MediaList.aspx?sele=" & selectStatic & "&userOrName=" & 0 & "&name=" & txtWhere.Text)
            Case 1
                Response.Redirect("/Management/Media/MediaList.aspx?sele=" & selectStatic & "&userOrName=" & 1 & "&user=" & txtWhere.Text)
        End Select
    End Sub

    ''' <summary>
    '''获取查询条件参数集合
    ''' </summary>
    ''' <param name="sele"></param>
    ''' <param name="isApp"></param>
    ''' <param name="userOrName"></param>
    ''' <param name="name"></param>
    ''' <param name="userName"></param>
    ''' <param name="hdId"></param>
    ''' <param name="IsConverted"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getWhereList(sele As Integer, isApp As String, userOrName As Integer, name As String, userName As String, hdId As String, IsConverted As Boolean) As ArrayList
        ' Returns a list holding a single condition for the given mode, joined with 并且. Mode 0
        ' returns Nothing instead of a list, but DataBind never calls it with 0. Modes 2, 5 and 6
        ' use none of the value arguments.
        Dim wheres As New ArrayList
        Dim where As Zenvanex.DAL.SqlWhereParam
        Select Case sele
            Case 0
                Return Nothing
            Case 1
                ' The comparison is case-sensitive, so only "true" gives the approved filter;
                ' "True" or any other text gives the not-approved filter.
                If isApp = "true" Then
                    where = New Zenvanex.DAL.SqlWhereParam("IsApproved", True, Zenvanex.DAL.SqlWhereType.等于, Zenvanex.DAL.LogicType.并且)
                Else
                    where = New Zenvanex.DAL.SqlWhereParam("IsApproved", False, Zenvanex.DAL.SqlWhereType.等于, Zenvanex.DAL.LogicType.并且)
                End If
            Case 2
                where = New Zenvanex.DAL.SqlWhereParam("IsBest", True, Zenvanex.DAL.SqlWhereType.等于, Zenvanex.DAL.LogicType.并且)
            Case 3
                If userOrName = 0 Then
                    ' A name is matched with the 包含 comparison, while a user name must match
                    ' exactly with 等于.
                    where = New Zenvanex.DAL.SqlWhereParam("Name", name, Zenvanex.DAL.SqlWhereType.包含, Zenvanex.DAL.LogicType.并且)
                Else
                    where = New Zenvanex.DAL.SqlWhereParam("UserName", userName, Zenvanex.DAL.SqlWhereType.等于, Zenvanex.DAL.LogicType.并且)
                End If
            Case 4
                ' hdId must be GUID text, such as the channel ID strings put in the dropdown by
                ' hdDataBind; text that is not a GUID makes the Guid constructor throw.
                Dim hdIds As New Guid(hdId)
                where = New Zenvanex.DAL.SqlWhereParam("ChannelID", hdIds, Zenvanex.DAL.SqlWhereType.等于, Zenvanex.DAL.LogicType.并且)
            Case 5
                where = New Zenvanex.DAL.SqlWhereParam("IsConverted", False, Zenvanex.DAL.SqlWhereType.等于, Zenvanex.DAL.LogicType.并且)
            Case 6
                ' MediaType 2 is also the type that ItemDataBound shows as pending approval
                ' without looking up a convert record.
                where = New Zenvanex.DAL.SqlWhereParam("MediaType", 2, Zenvanex.DAL.SqlWhereType.等于, Zenvanex.DAL.LogicType.并且)
        End Select
        wheres.Add(where)
        Return wheres
    End Function

    ''' <summary>
    ''' Runs only for data rows. It reads the row at the same index in DT_Data, then sets the text,
    ''' tooltip and onclick script of the status, recommend and top links. The onclick script passes
    ''' the row ID, or ID2 for a failed conversion, to the matching Ajax call.
    ''' </summary>
    Protected Sub Repeater1_ItemDataBound(sender As Object, e As RepeaterItemEventArgs) Handles Repeater1.ItemDataBound
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            If e.Item.ItemIndex >= 0 Then
                Dim isBest, istop As Boolean
                isBest = DT_Data.Rows(e.Item.ItemIndex).Item("UserBest")
                istop = DT_Data.Rows(e.Item.ItemIndex).Item("UserTop")
                Dim chanName As String = Zenvanex.BLL.Media.Provider.Medias.GetChannelName(DT_Data.Rows(e.Item.ItemIndex).Item("ChannelID").ToString())
                Dim IsApproved, IsConverted As Boolean
                Dim a As Integer
                IsApproved = DT_Data.Rows(e.Item.ItemIndex).Item("IsApproved")
                IsConverted = DT_Data.Rows(e.Item.ItemIndex).Item("IsConverted")
                a = DT_Data.Rows(e.Item.ItemIndex).Item("MediaType")
                Dim lblUserBest As HyperLink = e.Item.FindControl("lblUserBest")
                Dim lblUserTop As HyperLink = e.Item.FindControl("lblUserTop")
                Dim hlAuthent As HyperLink = e.Item.FindControl("hlAuthent")
                ' Approved rows always get the link to withdraw approval. Unapproved MediaType 2
                ' rows go straight to "待审核". Other rows are labeled from the convert record found
                ' by their ID2.
                If IsApproved Then
                    If IsApproved = True Then
                        hlAuthent.Text = "已审核"
                        hlAuthent.Attributes.Add("OnClick", "isappMedia('" & DT_Data.Rows(e.Item.ItemIndex).Item("ID").ToString() & "',false);")
                        hlAuthent.ToolTip = "点击取消审核"
                    End If
                ElseIf a = 2 Then
                    hlAuthent.Text = "待审核"
                    hlAuthent.Attributes.Add("OnClick", "isappMedia('" & DT_Data.Rows(e.Item.ItemIndex).Item("ID").ToString() & "',true);")
                    hlAuthent.ToolTip = "点击审核"
                Else
                    Dim id2 As String = DT_Data.Rows(e.Item.ItemIndex).Item("ID2").ToString()
                    Dim ftype As Zenvanex.BLL.Convert.MediaConvert = Zenvanex.BLL.Convert.Provider.MediaConverts.GetConvertFileByID(id2)
                    ' When no convert record exists, or its state is 0, the label is "未转换" and no
                    ' onclick is attached. State 4 offers a reconversion through Converted with
                    ' the row's ID2. A state not listed keeps the link text from the markup.
                    If ftype Is Nothing Then
                        hlAuthent.Text = "未转换"
                    Else
                        Select Case ftype.IsConverted
                            Case 0
                                hlAuthent.Text = "未转换"
                            Case 2
                                hlAuthent.Text = "转换中"
                            Case 3
                                If IsApproved = True Then
                                    hlAuthent.Text = "已审核"
                                    hlAuthent.Attributes.Add("OnClick", "isappMedia('" & DT_Data.Rows(e.Item.ItemIndex).Item("ID").ToString() & "',false);")
                                    hlAuthent.ToolTip = "点击取消审核"
                                Else
                                    hlAuthent.Text = "待审核"
                                    hlAuthent.Attributes.Add("OnClick", "isappMedia('" & DT_Data.Rows(e.Item.ItemIndex).Item("ID").ToString() & "',true);")
                                    hlAuthent.ToolTip = "点击审核"
                                End If
                            Case 4
                                hlAuthent.Text = "转换失败"
                                hlAuthent.Attributes.Add("OnClick", "Converted('" & DT_Data.Rows(e.Item.ItemIndex).Item("ID2").ToString() & "');")
                                hlAuthent.ToolTip = "重新转换"
                        End Select
                    End If
                End If
                ' A recommended row shows a red "荐" whose click passes false; otherwise the click
                ' passes true. The Ajax call therefore always flips the current state.
                If isBest Then
                    lblUserBest.Text = "荐"
                    lblUserBest.Attributes.Add("OnClick", "isBest('" & DT_Data.Rows(e.Item.ItemIndex).Item("ID").ToString() & "',false);")
                    lblUserBest.ForeColor = System.Drawing.Color.Red
                    lblUserBest.ToolTip = "点击取消推荐"
                Else
                    lblUserBest.Text = "未推荐"
                    lblUserBest.Attributes.Add("OnClick", "isBest('" & DT_Data.Rows(e.Item.ItemIndex).Item("ID").ToString() & "',true);")
                    lblUserBest.ToolTip = "点击推荐"
                End If
                ' The top flag follows the same pattern as the recommend link, shown in red when
                ' set.
                If istop Then
                    lblUserTop.Text = "顶"
                    lblUserTop.Attributes.Add("OnClick", "UserTop('" & DT_Data.Rows(e.Item.ItemIndex).Item("ID").ToString() & "',false);")
                    lblUserTop.ForeColor = System.Drawing.Color.Red
                    lblUserTop.ToolTip = "取消顶置"
                Else
                    lblUserTop.Text = "未顶置"
                    lblUserTop.Attributes.Add("OnClick", "UserTop('" & DT_Data.Rows(e.Item.ItemIndex).Item("ID").ToString() & "',true);")
                    lblUserTop.ToolTip = "顶置"
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Although the handler is named DropDownList1, it is wired to rpdHd. It sends the selected
    ''' channel ID, or "0" for all channels, as hdId with mode 4.
    ''' </summary>
    Protected Sub DropDownList1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles rpdHd.SelectedIndexChanged
        selectStatic = 4
        Dim sgetHdId As String = rpdHd.SelectedValue
        Response.Redirect("/Management/Media/MediaList.aspx?sele=" & selectStatic & "&hdId=" & sgetHdId)
    End Sub

    ''' <summary>
    ''' Mode 5 filters on IsConverted false through getWhereList.
    ''' </summary>
    Protected Sub LBIsConverted_Click(sender As Object, e As EventArgs) Handles LBIsConverted.Click
        selectStatic = 5
        Response.Redirect("/Management/Media/MediaList.aspx?sele=" & selectStatic & "&IsConverted=false")

    End Sub

    ''' <summary>
    ''' Adds the "全部频道" item with value 0 first, then one item for each channel row, using Name as
    ''' the text and the ID string as the value. Page_Load calls this before xiaLaDataBind.
    ''' </summary>
    Protected Sub hdDataBind()
        '加默认频道
        Dim goentiyty As New ListItem
        goentiyty.Text = "全部频道"
        goentiyty.Value = 0
        rpdHd.Items.Add(goentiyty)
        Dim Channel As DataTable = BLL.MediaChannels.Provider.MediaChannelsService.SelectAllInstance
        For Each entiyty In Channel.Rows
            Dim goto1 As New ListItem
            goto1.Text = entiyty("Name")
            goto1.Value = entiyty("ID").ToString
            rpdHd.Items.Add(goto1)
        Next
    End Sub


    '绑定下拉列表数据
    Protected Sub xiaLaDataBind()
        ' Restores the filter controls from the parameters after a redirect. If both "user" and
        ' "name" are present, "name" is checked last, so it ends up in the text box.
        If q("hdId").Length > 0 Then
            rpdHd.SelectedValue = q("hdId")
        End If
        If q("userOrName").Length > 0 Then
            DrpWhere.SelectedValue = q("userOrName")
        End If
        If q("user").Length > 0 Then
            txtWhere.Text = q("user")
        End If
        If q("name").Length > 0 Then
            txtWhere.Text = q("name")
        End If
    End Sub

#Region "assistant"

    ''' <summary>
    ''' 根据频道编号查询频道名称
    ''' </summary>
    ''' <param name="chanID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getChanNameByid(chanID As String) As String
        ' Uses the shared Chans service. The channel ID text is parsed as a GUID and set on a new
        ' record, which becomes Chans' Data for the lookup.
        Dim chanConditi As Zenvanex.BLL.MediaChannels.MediaChannels = Zenvanex.BLL.MediaChannels.Provider.NewMediaChannels
        chanConditi.ID = New System.Guid(chanID)
        Chans.Data = chanConditi
        ' When the lookup succeeds, the name is read from Chans.Data; otherwise "默认频道" is
        ' returned.
        If Chans.SelectSingleInstance Then
            chanConditi = Chans.Data
            Return chanConditi.Name
        Else
            Return "默认频道"
        End If
    End Function

#End Region

    ''' <summary>
    ''' Mode 6 lists rows with MediaType 2.
    ''' </summary>
    Protected Sub LBYin_Click(sender As Object, e As EventArgs) Handles LBYin.Click
        selectStatic = 6
        Response.Redirect("/Management/Media/MediaList.aspx?sele=" & selectStatic)
    End Sub

    ''' <summary>
    ''' 获取媒体文件的下载地址
    ''' </summary>
    ''' <param name="id">媒体编号</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function loadDownFile(id As String) As String
        ' Builds the download address from the server prefix, "Uploads/", the file name and the
        ' extension. For example, FileName "clip" and FileExt ".mp4" give the prefix followed by
        ' "Uploads/clip.mp4". If the lookup fails, the record is still the new one with only its
        ' ID set.
        Dim server As BLL.Server.Servers = BLL.Server.Provider.Servers
        Dim virto As Zenvanex.BLL.Media.Media = Zenvanex.BLL.Media.Provider.NewMedia
        Dim veds As Zenvanex.BLL.Media.Medias = Zenvanex.BLL.Media.Provider.Medias
        virto.ID = id
        veds.Data = virto
        If veds.SelectSingleInstance Then
            virto = veds.Data
        End If
        Return server.GetServerSrc & "Uploads/" & virto.FileName & virto.FileExt
    End Function

    Protected Sub LBHot_Click(sender As Object, e As EventArgs) Handles LBHot.Click
    End Sub
End Class
