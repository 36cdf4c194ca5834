Imports Zenvanex.Web
Imports System.Web
Imports System.Web.UI.WebControls

Partial Class CacheHtml
    Inherits Zenvanex.Web.ManagePage

    ''' <summary>
    ''' Each page object holds one instance, and a new page object is made for each request, so ID,
    ''' StartDate and EndDate set by one click are not seen by later requests. Each handler sets the
    ''' selector it needs on this instance before calling the publish method.
    ''' </summary>
    Dim cache_Ins As New Zenvanex.Output.Items.Cache_New
    ' The other system pages every published page links to (login.htm, register.htm, search.htm ...).
    Private Shared ReadOnly OtherSystemPages As Zenvanex.Output.Items.TemplateType() = {Zenvanex.Output.Items.TemplateType.Login, Zenvanex.Output.Items.TemplateType.Register, Zenvanex.Output.Items.TemplateType.Search, Zenvanex.Output.Items.TemplateType.Help, Zenvanex.Output.Items.TemplateType.Clause, Zenvanex.Output.Items.TemplateType.ForgetPassword, Zenvanex.Output.Items.TemplateType.ContactUs, Zenvanex.Output.Items.TemplateType.Ad, Zenvanex.Output.Items.TemplateType.Duty, Zenvanex.Output.Items.TemplateType.Services, Zenvanex.Output.Items.TemplateType.SiteMap, Zenvanex.Output.Items.TemplateType.AboutUs, Zenvanex.Output.Items.TemplateType.allPinot, Zenvanex.Output.Items.TemplateType.allhdList, Zenvanex.Output.Items.TemplateType.ChanList}

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Lists are filled only on the first request. On a postback their items come back from
        ' view state, and since Items.Add appends, filling them again would duplicate every entry.
        If Not IsPostBack Then
            ' This calls the private DataBind declared below, not the page's. It reads five tables
            ' in order: channels, HD channels, albums, HD albums and templates from
            ' GetNotSystemTemp. It adds one list item per row, so an empty table leaves its lists
            ' empty.
            DataBind()
        End If
        ' Runs on every request, postbacks included, so the link shows only while the signed-in
        ' name equals __AdminName.
        If Page.User.Identity.Name = Zenvanex.Web.Page.__AdminName Then
            ' The value is set again on every request, so a change of signed-in user takes effect
            ' on the next request without any stored flag.
            imgBtn_ALLALL.Visible = True
        Else
            imgBtn_ALLALL.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' This private DataBind shadows the page's own DataBind, so the call in Page_Load fills the
    ''' drop-down lists and does not evaluate binding expressions on the page.
    ''' </summary>
    Private Sub DataBind()
        ' Rows are added in table order. A DropDownList with items and no explicit choice reports
        ' its first item as selected, so the first row returned here is what the channel handlers
        ' publish by default.
        Dim dtChannel As DataTable = Zenvanex.BLL.MediaChannels.Provider.MediaChannelsService.SelectAllInstance()
        For Each rowAll As DataRow In dtChannel.Rows
            ' Both standard channel lists are filled from the same rows. Name is converted to
            ' String implicitly, so a DBNull name throws InvalidCastException.
            Me.ddl_channel.Items.Add(New ListItem(rowAll("Name"), rowAll("ID").ToString))
            Me.ddl_PlayerChannel.Items.Add(New ListItem(rowAll("Name"), rowAll("ID").ToString))
        Next
        ' The HD channel lists take their rows from the HD service, not the standard one.
        dtChannel = Zenvanex.BLL.HDMediaChannels.Provider.HDMediaChannelsService.SelectAllInstance()
        ' The dtChannel variable is reused for the HD table. Its rows feed both the HD player list
        ' and the HD list-channel list, in the same order.
        For Each rowAll As DataRow In dtChannel.Rows
            Me.ddl_HDPlayerChannel.Items.Add(New ListItem(rowAll("Name"), rowAll("ID").ToString))
            Me.ddl_HDListChannel.Items.Add(New ListItem(rowAll("Name"), rowAll("ID").ToString))
        Next
        ' The album IDs are stored as item values. imgBtn_AlbumByID_Click later copies the
        ' selected value into cache_Ins.ID unchanged.
        Dim dtAlbums As DataTable = Zenvanex.BLL.MediaAlbums.Provider.MediaAlbumsService.SelectAllInstance()
        For Each dr As DataRow In dtAlbums.Rows
            Me.ddl_Album.Items.Add(New ListItem(dr("Name"), dr("ID").ToString))
        Next
        ' The HD album table is enumerated straight from the service call and is not kept in a
        ' variable. Its items go only to ddl_AlbumHD.
        For Each dr As DataRow In Zenvanex.BLL.HDMediaAlbums.Provider.HDMediaAlbumsService.SelectAllInstance().Rows
            Me.ddl_AlbumHD.Items.Add(New ListItem(dr("Name"), dr("ID").ToString))
        Next
        ' Template items keep the template ID as the value and the name as the text.
        ' imgBtn_TemplateByID_Click uses both: the value as cache_Ins.ID and the text as the
        ' argument to CacheCustomSingle.
        Dim dtTemplate As DataTable = Zenvanex.BLL.Template.Provider.Templates.GetNotSystemTemp()
        For Each dr As DataRow In dtTemplate.Rows
            Me.ddl_Template.Items.Add(New ListItem(dr("Name"), dr("ID").ToString))
        Next

    End Sub
    ''' <summary>
    ''' Publishes the Index template type with no selector set on cache_Ins. Unlike the list and
    ''' player handlers, it removes no key from the in-memory Cache.
    ''' </summary>
    Protected Sub imgBtn_Index_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgBtn_Index.Click
        Dim b As Boolean = False
        ' updateProc(0, 0) and the success message follow only a True result. On False, updateProc
        ' is not called.
        b = cache_Ins.CacheHtmlSingle(Zenvanex.Output.Items.TemplateType.Index)
        If b = True Then
            Call cache_Ins.updateProc(0, 0)
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "首页发布成功！")
        Else
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
        End If
    End Sub
    ''' <summary>
    ''' Same flow as imgBtn_Index_Click with the HDIndex type. Only the success text differs, and no
    ''' Cache key is removed.
    ''' </summary>
    Protected Sub imgBtn_HDIndex_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgBtn_HDIndex.Click
        Dim b As Boolean = False
        b = cache_Ins.CacheHtmlSingle(Zenvanex.Output.Items.TemplateType.HDIndex)
        If b = True Then
            Call cache_Ins.updateProc(0, 0)
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "高清首页发布成功！")
        Else
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
        End If
    End Sub
    Protected Sub imgBtn_ListAll_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgBtn_ListAll.Click
        Dim b As Boolean = False
        ' Passes CacheType.Nothing where the filtered buttons pass ByDate or ByChannel. No ID or
        ' date is set before this call.
        b = cache_Ins.CacheHtmlMultiple(Zenvanex.Output.Items.TemplateType.VedioList, Output.Items.CacheType.Nothing)
        If b = True Then
            Call cache_Ins.updateProc(0, 0)
            ' Drops the in-memory entry under this key so that the next request rebuilds it from
            ' the new output. Removing a key that is not present does nothing.
            HttpContext.Current.Cache.Remove("list")
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "列表页发布成功！")
        Else
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
        End If
    End Sub
    ''' <summary>
    ''' No length test is made here. The ID is whatever ddl_channel reports as selected, which is
    ''' its first item when the user made no choice. The publish uses CacheHtmlSingle with the ID,
    ''' not CacheHtmlMultiple with ByChannel as the player handlers do.
    ''' </summary>
    Protected Sub imgBtn_List_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgBtn_List.Click
        Dim strChannelID As String = Me.ddl_channel.SelectedValue
        cache_Ins.ID = strChannelID
        ' The selected channel reaches the publish call only through cache_Ins.ID, so it must be
        ' set first.
        If cache_Ins.CacheHtmlSingle(Zenvanex.Output.Items.TemplateType.VedioList) = True Then
            ' Here "list" is removed before updateProc, the reverse of the order in
            ' imgBtn_ListAll_Click. Both calls still run only after a True result.
            HttpContext.Current.Cache.Remove("list")
            Call cache_Ins.updateProc(0, 0)
            ' The message shows the channel ID taken from the list value, not the channel's
            ' display name.
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "列表页发布成功,频道" + strChannelID + "！")
        Else
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
        End If
    End Sub
    ''' <summary>
    ''' Publishes every VedioPlayer page with no filter. It then drops "player", the key that every
    ''' standard player handler in this page removes after a True result.
    ''' </summary>
    Protected Sub imgBtn_PlayerAll_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgBtn_PlayerAll.Click
        Dim b As Boolean = False
        b = cache_Ins.CacheHtmlMultiple(Zenvanex.Output.Items.TemplateType.VedioPlayer, Output.Items.CacheType.Nothing)
        If b = True Then
            HttpContext.Current.Cache.Remove("player")
            Call cache_Ins.updateProc(0, 0)
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "播放页发布成功！")
        Else
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
        End If
    End Sub
    Protected Sub imgBtn_PlayerID_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgBtn_PlayerID.Click
        Dim b As Boolean
        ' Only blank input is refused here. Any other text is sent as the ID, and a False result
        ' is reported as a missing video.
        Dim strId As String = Me.txt_PlayerID.Text.Trim()
        ' Trim runs first, so input of only spaces counts as blank here and shows the empty-ID
        ' message.
        If strId.Length = 0 Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "视频ID不能为空！")
            Exit Sub
        End If
        b = False
        ' The trimmed text is what is sent. For example, " 42 " becomes "42" here and also in the
        ' success message.
        cache_Ins.ID = strId


        b = cache_Ins.CacheHtmlSingle(Zenvanex.Output.Items.TemplateType.VedioPlayer)
        If b = True Then
            ' A single-ID publish reports 1, 1 and then 0, 0, the same pattern as the fifteen-step
            ' run with a total of one.
            Dim bResult As Boolean = cache_Ins.updateProc(1, 1)
            Call cache_Ins.updateProc(0, 0)
            ' The key is removed after both updateProc calls, so the in-memory entry is cleared
            ' last.
            HttpContext.Current.Cache.Remove("player")
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "播放页发布成功,视频ID：" + strId + "！")
        Else
            ' This is the only handler whose False branch reports a missing item instead of the
            ' general data error.
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "该视频不存在！")
        End If
    End Sub
    ''' <summary>
    ''' The checks run in this order: blank start, blank end, start after end. Each failing check
    ''' shows a message and returns before any field on cache_Ins is set.
    ''' </summary>
    Protected Sub imgBtn_PlayerDate_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgBtn_PlayerDate.Click
        ' HtmlInputText.Value returns an empty string when the box is blank, so the Length test
        ' needs no Nothing check.
        Dim strStart As String = Me.txt_StartDate.Value
        Dim strEnd As String = Me.txt_EndData.Value

        ' Only the start box is required. A blank end is filled with the current time below, so
        ' start alone means from that start up to now.
        If strStart.Length = 0 Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "请选择开始日期！")
            Exit Sub
        End If

        If strEnd.Length = 0 Then
            ' An empty end date becomes the current date and time. It is written in the current
            ' culture, so the Parse below reads it back.
            strEnd = DateTime.Now.ToString()
        End If


        ' DateTime.Parse uses the current culture and throws FormatException on text it cannot
        ' read, and nothing here catches it. Equal start and end values pass this check.
        If DateTime.Parse(strStart) > DateTime.Parse(strEnd) Then
            ' For example, a start value that parses later than the end value makes the comparison
            ' True, and the handler stops here before StartDate is assigned.
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "开始日期不能大于结束日期！")
            Exit Sub
        End If
        Dim b As Boolean = False

        ' The strings are passed as entered, not the parsed values. The end may be the text
        ' produced just above.
        cache_Ins.StartDate = strStart
        cache_Ins.EndDate = strEnd

        ' ByDate selects the date-filtered publish, which uses StartDate and EndDate. ID is not
        ' set by this handler.
        b = cache_Ins.CacheHtmlMultiple(Zenvanex.Output.Items.TemplateType.VedioPlayer, Zenvanex.Output.Items.CacheType.ByDate)
        If b = True Then
            Call cache_Ins.updateProc(0, 0)
            HttpContext.Current.Cache.Remove("player")
            ' strEnd here may be the generated current time, so the message can show a value the
            ' user never typed.
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "播放页发布成功,日期：" + strStart + " 到 " + strEnd + "！")
        Else
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
        End If

    End Sub
    ''' <summary>
    ''' Publishes player pages for one channel. The ID comes from ddl_PlayerChannel, filled from the
    ''' standard channel table in DataBind.
    ''' </summary>
    Protected Sub imgBtn_PlayerChannel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgBtn_PlayerChannel.Click
        Dim strChannelID As String = Me.ddl_PlayerChannel.SelectedValue
        ' SelectedValue is an empty string when the channel list has no items, which happens when
        ' no channels were loaded.
        If strChannelID.Length = 0 Then
            ' When this branch is taken, cache_Ins.ID stays unset and no publish call is made.
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "频道ID不能为空！")
            Exit Sub
        End If

        Dim b As Boolean = False
        cache_Ins.ID = strChannelID
        ' ByChannel is the CacheType these handlers pair with an ID. The date handlers pair ByDate
        ' with StartDate and EndDate instead.
        b = cache_Ins.CacheHtmlMultiple(Zenvanex.Output.Items.TemplateType.VedioPlayer, Output.Items.CacheType.ByChannel)
        If b = True Then
            Call cache_Ins.updateProc(0, 0)
            HttpContext.Current.Cache.Remove("player")
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "播放页发布成功,频道ID：" + strChannelID + "！")
        Else
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
        End If
    End Sub

    ''' <summary>
    ''' Publishes all HDList pages with CacheType.Nothing. Its key is "hdlist", kept apart from the
    ''' standard "list" key.
    ''' </summary>
    Protected Sub imgBtn_HDList_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgBtn_HDList.Click
        Dim b As Boolean = False
        b = cache_Ins.CacheHtmlMultiple(Zenvanex.Output.Items.TemplateType.HDList, Output.Items.CacheType.Nothing)
        If b = True Then
            Call cache_Ins.updateProc(0, 0)
            HttpContext.Current.Cache.Remove("hdlist")
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "高清列表页发布成功！")
        Else
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
        End If
    End Sub
    ''' <summary>
    ''' This is the HD counterpart of imgBtn_List_Click. It sets the ID from ddl_HDListChannel with
    ''' no length test and publishes through CacheHtmlSingle, then removes "hdlist" after
    ''' updateProc.
    ''' </summary>
    Protected Sub imgBtn_HDListChannel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgBtn_HDListChannel.Click
        Dim strChannelID As String = Me.ddl_HDListChannel.SelectedValue
        cache_Ins.ID = strChannelID
        If cache_Ins.CacheHtmlSingle(Zenvanex.Output.Items.TemplateType.HDList) = True Then
            Call cache_Ins.updateProc(0, 0)
            HttpContext.Current.Cache.Remove("hdlist")
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "高清列表页发布成功,频道：" + strChannelID + "！")
        Else
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
        End If
    End Sub
    ''' <summary>
    ''' Publishes all HDPlayer pages and drops "hdplayer". Every HD player handler here removes that
    ''' key, and none touches the standard "player" key.
    ''' </summary>
    Protected Sub imgBtn_HDPlayerAll_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgBtn_HDPlayerAll.Click
        Dim b As Boolean = False
        b = cache_Ins.CacheHtmlMultiple(Zenvanex.Output.Items.TemplateType.HDPlayer, Output.Items.CacheType.Nothing)
        If b = True Then
            Call cache_Ins.updateProc(0, 0)
            HttpContext.Current.Cache.Remove("hdplayer")
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "高清播放页发布成功！")
        Else
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
        End If
    End Sub
    ''' <summary>
    ''' This follows imgBtn_PlayerChannel_Click step for step, with ddl_HDPlayerChannel filled from
    ''' the HD channel table.
    ''' </summary>
    Protected Sub imgBtn_HDPlayerChannel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgBtn_HDPlayerChannel.Click
        Dim strChannelID As String = Me.ddl_HDPlayerChannel.SelectedValue
        If strChannelID.Length = 0 Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "频道ID不能为空！")
            Exit Sub
        End If

        Dim b As Boolean = False
        cache_Ins.ID = strChannelID
        b = cache_Ins.CacheHtmlMultiple(Zenvanex.Output.Items.TemplateType.HDPlayer, Output.Items.CacheType.ByChannel)
        If b = True Then
            Call cache_Ins.updateProc(0, 0)
            HttpContext.Current.Cache.Remove("hdplayer")
            ' The success text matches the one in imgBtn_PlayerChannel_Click word for word, so
            ' this message does not show which kind of player was published.
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "播放页发布成功,频道ID：" + strChannelID + "！")
        Else
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
        End If
    End Sub
    ''' <summary>
    ''' Same steps as imgBtn_PlayerDate_Click over the HD date boxes: start required, a blank end
    ''' becomes now, and start after end is refused. Parse can throw FormatException just as it can
    ''' there.
    ''' </summary>
    Protected Sub imgBtn_HDPlayerDate_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgBtn_HDPlayerDate.Click
        Dim strStart As String = Me.txt_StartDate_HDPlayer.Value
        Dim strEnd As String = Me.txt_EndData_HDPlayer.Value

        If strStart.Length = 0 Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "请选择开始日期！")
            Exit Sub
        End If

        If strEnd.Length = 0 Then
            strEnd = DateTime.Now.ToString()
        End If

        ' Both values are parsed with the current culture. The end may be the text from
        ' DateTime.Now.ToString just above, so the round trip uses the same culture.
        If DateTime.Parse(strStart) > DateTime.Parse(strEnd) Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "开始日期不能大于结束日期！")
            Exit Sub
        End If

        Dim b As Boolean = False

        cache_Ins.StartDate = strStart
        cache_Ins.EndDate = strEnd

        ' ByDate with the HD template type. StartDate and EndDate carry the text as entered, not
        ' the parsed DateTime values.
        b = cache_Ins.CacheHtmlMultiple(Zenvanex.Output.Items.TemplateType.HDPlayer, Output.Items.CacheType.ByDate)
        If b = True Then
            Call cache_Ins.updateProc(0, 0)
            HttpContext.Current.Cache.Remove("hdplayer")
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "高清播放页发布成功,日期：" + strStart + " 到 " + strEnd + "！")
        Else
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
        End If


    End Sub
    ''' <summary>
    ''' This handler takes its ID from a text box, like imgBtn_PlayerID_Click. The input goes
    ''' through QuickValidate with a digit pattern instead of the length test used there.
    ''' </summary>
    Protected Sub imgBtn_HDPlayerID_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgBtn_HDPlayerID.Click
        Dim b As Boolean
        ' Trim runs before validation, so surrounding spaces do not cause the digit check to fail.
        Dim strId As String = Me.txt_HDPlayerID.Text.Trim()
        ' Only digit strings pass, for example "42" or "007". Letters and signs are turned away
        ' before cache_Ins.ID is set.
        If Zenvanex.Web.Common.QuickValidate("^[1-9]*[0-9]*$", strId) = False Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "必须是数字！")
            Exit Sub
        End If
        b = False
        cache_Ins.ID = strId


        b = cache_Ins.CacheHtmlSingle(Zenvanex.Output.Items.TemplateType.HDPlayer)
        If b = True Then
            ' The 1, 1 then 0, 0 sequence matches the standard single-ID player handler.
            Dim bResult As Boolean = cache_Ins.updateProc(1, 1)
            Call cache_Ins.updateProc(0, 0)
            HttpContext.Current.Cache.Remove("hdplayer")
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "高清播放页发布成功,视频ID：" + strId + "！")
        Else
            ' A False result shows the general data error here, whereas imgBtn_PlayerID_Click
            ' reports a missing video.
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
        End If
    End Sub

    ''' <summary>
    ''' Publishes user pages with no filter. None of the user handlers in this page removes a key
    ''' from the in-memory Cache.
    ''' </summary>
    Protected Sub imgBtn_UserAll_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgBtn_UserAll.Click
        Dim b As Boolean = False
        b = cache_Ins.CacheHtmlMultiple(Zenvanex.Output.Items.TemplateType.UserIndex, Output.Items.CacheType.Nothing)
        If b = True Then
            Call cache_Ins.updateProc(0, 0)
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "用户主页发布成功！")
        Else
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
        End If
    End Sub
    Protected Sub imgBtn_UserID_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgBtn_UserID.Click
        Dim b As Boolean
        ' The user box is read through Value and is not trimmed, so the name is looked up exactly
        ' as typed, spaces included.
        Dim strUser As String = Me.txt_UserID.Value
        If strUser.Length = 0 Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "用户不能为空！")
            Exit Sub
        End If
        b = False
        ' The name typed in is turned into an ID here. The publish call receives the ID, not the
        ' name.
        cache_Ins.ID = Zenvanex.BLL.User.Provider.Users.GetUserIDByUserName(strUser)

        ' CacheHtmlSingle with UserIndex publishes the one user whose ID was just looked up.
        b = cache_Ins.CacheHtmlSingle(Zenvanex.Output.Items.TemplateType.UserIndex)
        If b = True Then
            Call cache_Ins.updateProc(0, 0)
            ' The message shows the name as typed, not the ID that was published.
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "用户页发布成功,用户：" + strUser + "！")
        Else
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
        End If
    End Sub
    ''' <summary>
    ''' Same date checks as the player date handlers, over the user date boxes. A blank end becomes
    ''' the current time.
    ''' </summary>
    Protected Sub imgBtn_UserDate_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgBtn_UserDate.Click
        Dim strStart As String = Me.txt_startDate_User.Value
        Dim strEnd As String = Me.txt_endDate_User.Value

        If strStart.Length = 0 Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "请选择开始日期！")
            Exit Sub
        End If
        If strEnd.Length = 0 Then
            strEnd = DateTime.Now.ToString()
        End If
        ' Equal start and end pass, and a start that parses later than the end stops the handler
        ' before any field is set.
        If DateTime.Parse(strStart) > DateTime.Parse(strEnd) Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "开始日期不能大于结束日期！")
            Exit Sub
        End If
        Dim b As Boolean = False

        cache_Ins.StartDate = strStart
        cache_Ins.EndDate = strEnd

        ' ByDate with UserIndex. StartDate and EndDate are the strings checked above.
        b = cache_Ins.CacheHtmlMultiple(Zenvanex.Output.Items.TemplateType.UserIndex, Output.Items.CacheType.ByDate)
        If b = True Then
            Call cache_Ins.updateProc(0, 0)
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "用户页发布成功,日期：" + strStart + " 到 " + strEnd + "！")
        Else
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
        End If

    End Sub
    ''' <summary>
    ''' Publishes the album list as one page with CacheHtmlSingle and no selector. It removes the
    ''' "albums" key.
    ''' </summary>
    Private Sub imgBtn_AlbumsAll_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgBtn_AlbumsAll.Click

        Dim b As Boolean = False
        b = cache_Ins.CacheHtmlSingle(Zenvanex.Output.Items.TemplateType.AlbumList)
        If b = True Then
            Call cache_Ins.updateProc(0, 0)
            HttpContext.Current.Cache.Remove("albums")
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "专辑列表页发布成功！")
        Else
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
        End If
    End Sub
    ''' <summary>
    ''' The key "albumshd" belongs to the HD album list. It is a different key from "albumhd", which
    ''' the HD album-content handlers remove.
    ''' </summary>
    Private Sub imgBtn_AlbumsHDAll_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgBtn_AlbumsHDAll.Click
        Dim b As Boolean = False
        b = cache_Ins.CacheHtmlSingle(Zenvanex.Output.Items.TemplateType._HDAlbumsList)
        If b = True Then
            Call cache_Ins.updateProc(0, 0)
            HttpContext.Current.Cache.Remove("albumshd")
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "高清专辑列表页发布成功！")
        Else
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
        End If
    End Sub
    ''' <summary>
    ''' Album content for every album uses CacheHtmlMultiple with Nothing, while the per-album
    ''' handler below uses CacheHtmlSingle with an ID.
    ''' </summary>
    Private Sub imgBtn_AlbumAll_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgBtn_AlbumAll.Click
        Dim b As Boolean = False
        b = cache_Ins.CacheHtmlMultiple(Zenvanex.Output.Items.TemplateType.Album, Output.Items.CacheType.Nothing)
        If b = True Then
            Call cache_Ins.updateProc(0, 0)
            HttpContext.Current.Cache.Remove("album")
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "专辑内容列表页发布成功！")
        Else
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
        End If
    End Sub
    ''' <summary>
    ''' The album ID is taken from ddl_Album with no length test, so with no user choice the first
    ''' album loaded by DataBind is published.
    ''' </summary>
    Private Sub imgBtn_AlbumByID_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgBtn_AlbumByID.Click
        Dim strAlbum As String = Me.ddl_Album.SelectedValue
        Dim b As Boolean = False
        cache_Ins.ID = strAlbum
        b = cache_Ins.CacheHtmlSingle(Zenvanex.Output.Items.TemplateType.Album)
        If b = True Then
            Call cache_Ins.updateProc(0, 0)
            HttpContext.Current.Cache.Remove("album")
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "专辑内容列表页发布成功,专辑ID：" + strAlbum + "！")
        Else
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
        End If
    End Sub
    ''' <summary>
    ''' Publishes the channel list page and drops "channels". No selector is set.
    ''' </summary>
    Private Sub imgBtn_ChannelsAll_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgBtn_ChannelsAll.Click
        Dim b As Boolean = False
        b = cache_Ins.CacheHtmlSingle(Zenvanex.Output.Items.TemplateType.ChannelsList)
        If b = True Then
            Call cache_Ins.updateProc(0, 0)
            HttpContext.Current.Cache.Remove("channels")
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "频道列表页发布成功！")
        Else
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
        End If
    End Sub
    ''' <summary>
    ''' Publishes the all-videos list and drops "all".
    ''' </summary>
    Private Sub imgBtn_AllVedios_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgBtn_AllVedios.Click
        Dim b As Boolean = False
        b = cache_Ins.CacheHtmlSingle(Zenvanex.Output.Items.TemplateType.AllVedioList)
        If b = True Then
            Call cache_Ins.updateProc(0, 0)
            HttpContext.Current.Cache.Remove("all")
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "所有视频列表页发布成功！")
        Else
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
        End If
    End Sub
    ''' <summary>
    ''' HD counterpart of imgBtn_AllVedios_Click. Its key is "allhd".
    ''' </summary>
    Private Sub imgBtn_AllHDVedios_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgBtn_AllHDVedios.Click
        Dim b As Boolean = False
        b = cache_Ins.CacheHtmlSingle(Zenvanex.Output.Items.TemplateType.HDAllVedioList)
        If b = True Then
            Call cache_Ins.updateProc(0, 0)
            HttpContext.Current.Cache.Remove("allhd")
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "所有高清视频列表页发布成功！")
        Else
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
        End If
    End Sub
    ''' <summary>
    ''' Publishes the HD channel list and drops "hdchannels".
    ''' </summary>
    Private Sub imgBtn_HDChannelsAll_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgBtn_HDChannelsAll.Click
        Dim b As Boolean = False
        b = cache_Ins.CacheHtmlSingle(Zenvanex.Output.Items.TemplateType.HDChannelsList)
        If b = True Then
            Call cache_Ins.updateProc(0, 0)
            HttpContext.Current.Cache.Remove("hdchannels")
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "高清频道列表页发布成功！")
        Else
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
        End If
    End Sub
    ''' <summary>
    ''' Publishes HD album content for every album. The success text is the same as the standard
    ''' album-content handler's.
    ''' </summary>
    Private Sub imgBtn_AlbumHDAll_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgBtn_AlbumHDAll.Click
        Dim b As Boolean = False
        b = cache_Ins.CacheHtmlMultiple(Zenvanex.Output.Items.TemplateType.HDAlbum, Output.Items.CacheType.Nothing)
        If b = True Then
            Call cache_Ins.updateProc(0, 0)
            HttpContext.Current.Cache.Remove("albumhd")
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "专辑内容列表页发布成功！")
        Else
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
        End If
    End Sub
    ''' <summary>
    ''' Per-album HD publish. The ID comes from ddl_AlbumHD, which holds the HD album table's IDs.
    ''' </summary>
    Private Sub imgBtn_AlbumHDByID_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgBtn_AlbumHDByID.Click
        Dim strAlbum As String = Me.ddl_AlbumHD.SelectedValue
        Dim b As Boolean = False
        cache_Ins.ID = strAlbum
        b = cache_Ins.CacheHtmlSingle(Zenvanex.Output.Items.TemplateType.HDAlbum)
        If b = True Then
            Call cache_Ins.updateProc(0, 0)
            HttpContext.Current.Cache.Remove("albumhd")
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "专辑内容列表页发布成功,专辑ID：" + strAlbum + "！")
        Else
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
        End If
    End Sub
    ''' <summary>
    ''' CacheCustomMulti takes no arguments and no selector is set before it, so this handler's
    ''' result does not depend on any form input.
    ''' </summary>
    Private Sub imgBtn_Templates_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgBtn_Templates.Click
        Dim b As Boolean = False
        b = cache_Ins.CacheCustomMulti()
        If b = True Then
            Call cache_Ins.updateProc(0, 0)
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "所有自定义模板发布成功！")
        Else
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
        End If
    End Sub
    ''' <summary>
    ''' Publishes one custom template chosen in ddl_Template.
    ''' </summary>
    Private Sub imgBtn_TemplateByID_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgBtn_TemplateByID.Click
        Dim strTemplate As String = Me.ddl_Template.SelectedValue
        Dim b As Boolean = False
        cache_Ins.ID = strTemplate
        ' The template's display name is passed along with the ID. When the template list is
        ' empty, SelectedItem is Nothing and reading Text throws.
        b = cache_Ins.CacheCustomSingle(Me.ddl_Template.SelectedItem.Text)
        If b = True Then
            ' On success only the message is shown. No updateProc call and no Cache.Remove follow
            ' in this handler.
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "自定义模板发布成功,模板ID：" + strTemplate + "！")
        Else
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
        End If
    End Sub
    ''' <summary>
    ''' Publishes fifteen template types in the fixed order below. The first step that returns False
    ''' stops the run, so types before it stay published and types after it are not attempted.
    ''' </summary>
    Private Sub imgBtn_AllOtherSystem_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgBtn_AllOtherSystem.Click
        Dim b As Boolean = False
        '推荐专题
        b = cache_Ins.CacheHtmlSingle(Zenvanex.Output.Items.TemplateType.Special)
        ' updateProc runs before the result is checked, so it is also called for the step that
        ' failed. The first argument counts the steps from 1 to 15 and the second stays at 16.
        Dim bResult As Boolean = cache_Ins.updateProc(1, 16)
        ' A False result shows the general error after updateProc has already run for step 1.
        If b = False Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
            Exit Sub
        End If
        '专题内容
        b = cache_Ins.CacheHtmlSingle(Zenvanex.Output.Items.TemplateType.SpecialContent)
        ' Step 2 follows the same publish, report, check pattern. Each later step increases the
        ' first argument by one.
        bResult = cache_Ins.updateProc(2, 16)
        If b = False Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
            Exit Sub
        End If

        '新闻列表
        b = cache_Ins.CacheHtmlSingle(Zenvanex.Output.Items.TemplateType.NewsList)
        bResult = cache_Ins.updateProc(3, 16)
        If b = False Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
            Exit Sub
        End If
        '新闻内容
        b = cache_Ins.CacheHtmlSingle(Zenvanex.Output.Items.TemplateType.News)
        bResult = cache_Ins.updateProc(4, 16)
        If b = False Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
            Exit Sub
        End If
        '评论列表
        b = cache_Ins.CacheHtmlSingle(Zenvanex.Output.Items.TemplateType.CommentList)
        bResult = cache_Ins.updateProc(5, 16)
        If b = False Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
            Exit Sub
        End If
        '图片列表
        b = cache_Ins.CacheHtmlSingle(Zenvanex.Output.Items.TemplateType.Picture)
        bResult = cache_Ins.updateProc(6, 16)
        If b = False Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
            Exit Sub
        End If
        '图说列表
        b = cache_Ins.CacheHtmlSingle(Zenvanex.Output.Items.TemplateType.PicturesList)
        bResult = cache_Ins.updateProc(7, 16)
        If b = False Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
            Exit Sub
        End If
        '图说内容
        b = cache_Ins.CacheHtmlSingle(Zenvanex.Output.Items.TemplateType.Pictures)
        bResult = cache_Ins.updateProc(8, 16)
        If b = False Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
            Exit Sub
        End If
        '视频直播
        b = cache_Ins.CacheHtmlSingle(Zenvanex.Output.Items.TemplateType.Live)
        bResult = cache_Ins.updateProc(9, 16)
        If b = False Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
            Exit Sub
        End If
        '频道页
        b = cache_Ins.CacheHtmlMultiple(Zenvanex.Output.Items.TemplateType.Channel, Output.Items.CacheType.Nothing)
        ' Channel is the only step in this run that uses CacheHtmlMultiple. The others use
        ' CacheHtmlSingle.
        bResult = cache_Ins.updateProc(10, 16)
        If b = False Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
            Exit Sub
        End If
        '栏目页
        b = cache_Ins.CacheHtmlSingle(Zenvanex.Output.Items.TemplateType.Column)
        bResult = cache_Ins.updateProc(11, 16)
        If b = False Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
            Exit Sub
        End If
        '音频列表
        b = cache_Ins.CacheHtmlSingle(Zenvanex.Output.Items.TemplateType.Music)
        bResult = cache_Ins.updateProc(12, 16)
        If b = False Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
            Exit Sub
        End If
        '音频播放页
        b = cache_Ins.CacheHtmlSingle(Zenvanex.Output.Items.TemplateType.MusicPlay)
        bResult = cache_Ins.updateProc(13, 16)
        If b = False Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
            Exit Sub
        End If
        '友情链接
        b = cache_Ins.CacheHtmlSingle(Zenvanex.Output.Items.TemplateType.Link)
        bResult = cache_Ins.updateProc(14, 16)
        If b = False Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
            Exit Sub
        End If
        '微博客列表
        b = cache_Ins.CacheHtmlSingle(Zenvanex.Output.Items.TemplateType.MicroBlogList)
        ' Step 15 is reported before its own result is known and before the fifteen
        ' OtherSystemPages are published. Those pages get no updateProc call of their own.
        bResult = cache_Ins.updateProc(15, 16)
        ' AndAlso short-circuits. If MicroBlogList returned False, no page in the array is
        ' attempted, and the first False inside the loop skips the rest. For example, if Login
        ' returns True and Register returns False, Search through ChanList are not called.
        For Each other As Zenvanex.Output.Items.TemplateType In OtherSystemPages
            b = b AndAlso cache_Ins.CacheHtmlSingle(other)
        Next
        ' One check here covers both MicroBlogList and every array page, so the message cannot
        ' tell which of them failed.
        If b = False Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
            Exit Sub
        End If

        ' Reaching this line means every step returned True. Only then is updateProc(0, 0) sent.
        If b = True Then
            ' The 0, 0 call is sent once at the end, after all fifteen numbered steps and the
            ' array pages have returned True.
            Call cache_Ins.updateProc(0, 0)
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "其他系统模板页发布成功！")
        End If

    End Sub

    ''' <summary>
    ''' Publishes everything in one pass: twelve of the other system types, then the single pages,
    ''' then the paged types, then all custom templates. News, CommentList and Picture are not among
    ''' the twelve. The first failure stops the run and earlier output stays. Unlike the single
    ''' buttons, this sequence calls neither updateProc nor Cache.Remove. The handler takes
    ''' EventArgs because the control is a LinkButton.
    ''' </summary>
    Private Sub imgBtn_ALLALL_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgBtn_ALLALL.Click
        Dim b As Boolean = False
        '推荐专题
        b = cache_Ins.CacheHtmlSingle(Zenvanex.Output.Items.TemplateType.Special)
        ' Each step in this run is a single publish call followed by the same check. None of them
        ' sets ID, StartDate or EndDate.
        If b = False Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
            Exit Sub
        End If
        '专题内容
        b = cache_Ins.CacheHtmlSingle(Zenvanex.Output.Items.TemplateType.SpecialContent)
        If b = False Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
            Exit Sub
        End If

        '新闻列表
        b = cache_Ins.CacheHtmlSingle(Zenvanex.Output.Items.TemplateType.NewsList)
        If b = False Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
            Exit Sub
        End If
        '图说列表
        b = cache_Ins.CacheHtmlSingle(Zenvanex.Output.Items.TemplateType.PicturesList)
        If b = False Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
            Exit Sub
        End If
        '图说内容
        b = cache_Ins.CacheHtmlSingle(Zenvanex.Output.Items.TemplateType.Pictures)
        If b = False Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
            Exit Sub
        End If
        '视频直播
        b = cache_Ins.CacheHtmlSingle(Zenvanex.Output.Items.TemplateType.Live)
        If b = False Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
            Exit Sub
        End If
        '频道页
        b = cache_Ins.CacheHtmlMultiple(Zenvanex.Output.Items.TemplateType.Channel, Output.Items.CacheType.Nothing)
        ' As in imgBtn_AllOtherSystem_Click, Channel is published with CacheHtmlMultiple and
        ' CacheType.Nothing.
        If b = False Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
            Exit Sub
        End If
        '栏目页
        b = cache_Ins.CacheHtmlSingle(Zenvanex.Output.Items.TemplateType.Column)
        If b = False Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
            Exit Sub
        End If
        '音频列表
        b = cache_Ins.CacheHtmlSingle(Zenvanex.Output.Items.TemplateType.Music)
        If b = False Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
            Exit Sub
        End If
        '音频播放页
        b = cache_Ins.CacheHtmlSingle(Zenvanex.Output.Items.TemplateType.MusicPlay)
        If b = False Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
            Exit Sub
        End If
        '友情链接
        b = cache_Ins.CacheHtmlSingle(Zenvanex.Output.Items.TemplateType.Link)
        If b = False Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
            Exit Sub
        End If
        '微博客列表
        b = cache_Ins.CacheHtmlSingle(Zenvanex.Output.Items.TemplateType.MicroBlogList)
        If b = False Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
            Exit Sub
        End If

        '首页
        b = cache_Ins.CacheHtmlSingle(Zenvanex.Output.Items.TemplateType.Index)
        ' Index is published only after all twelve other system types have returned True. A
        ' failure among them leaves the index as it was.
        If b = False Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
            Exit Sub
        End If
        '高清首页
        b = cache_Ins.CacheHtmlSingle(Zenvanex.Output.Items.TemplateType.HDIndex)
        If b = False Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
            Exit Sub
        End If
        '频道列表
        b = cache_Ins.CacheHtmlSingle(Zenvanex.Output.Items.TemplateType.ChannelsList)
        ' This step and the next three cover the list pages that individual buttons above publish
        ' with CacheHtmlSingle, here in one chain.
        If b = False Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
            Exit Sub
        End If
        '高清频道列表
        b = cache_Ins.CacheHtmlSingle(Zenvanex.Output.Items.TemplateType.HDChannelsList)
        If b = False Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
            Exit Sub
        End If
        '专辑列表
        b = cache_Ins.CacheHtmlSingle(Zenvanex.Output.Items.TemplateType.AlbumList)
        If b = False Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
            Exit Sub
        End If
        '高清专辑列表
        b = cache_Ins.CacheHtmlSingle(Zenvanex.Output.Items.TemplateType._HDAlbumsList)
        If b = False Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
            Exit Sub
        End If
        '所有视频列表
        b = cache_Ins.CacheHtmlSingle(Zenvanex.Output.Items.TemplateType.AllVedioList)
        If b = False Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
            Exit Sub
        End If
        '所有高清视频列表
        b = cache_Ins.CacheHtmlSingle(Zenvanex.Output.Items.TemplateType.HDAllVedioList)
        If b = False Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
            Exit Sub
        End If

        '列表
        b = cache_Ins.CacheHtmlMultiple(Zenvanex.Output.Items.TemplateType.VedioList, Output.Items.CacheType.Nothing)
        ' Every paged type in this run passes CacheType.Nothing, so each is published without a
        ' channel, date or ID filter.
        If b = False Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
            Exit Sub
        End If
        '高清列表
        b = cache_Ins.CacheHtmlMultiple(Zenvanex.Output.Items.TemplateType.HDList, Output.Items.CacheType.Nothing)
        If b = False Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
            Exit Sub
        End If
        '专辑内容列表
        b = cache_Ins.CacheHtmlMultiple(Zenvanex.Output.Items.TemplateType.Album, Output.Items.CacheType.Nothing)
        If b = False Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
            Exit Sub
        End If
        '高清专辑内容列表
        b = cache_Ins.CacheHtmlMultiple(Zenvanex.Output.Items.TemplateType.HDAlbum, Output.Items.CacheType.Nothing)
        If b = False Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
            Exit Sub
        End If
        '播放页
        b = cache_Ins.CacheHtmlMultiple(Zenvanex.Output.Items.TemplateType.VedioPlayer, Output.Items.CacheType.Nothing)
        If b = False Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
            Exit Sub
        End If
        '高清播放页
        b = cache_Ins.CacheHtmlMultiple(Zenvanex.Output.Items.TemplateType.HDPlayer, Output.Items.CacheType.Nothing)
        ' The HD player pages are the last paged type. Custom templates follow only after they
        ' return True.
        If b = False Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
            Exit Sub
        End If

        '自定义模板
        b = cache_Ins.CacheCustomMulti()
        ' The fifteen OtherSystemPages run after CacheCustomMulti. If it returned False, AndAlso
        ' skips the whole array, and the first False within the array skips the remaining pages.
        For Each other As Zenvanex.Output.Items.TemplateType In OtherSystemPages
            b = b AndAlso cache_Ins.CacheHtmlSingle(other)
        Next
        If b = False Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "数据处理错误！")
            Exit Sub
        End If

        ' This test is always True here, because the check just above exits on False.
        If b = True Then
            Zenvanex.Web.MsgBox.Show(Page, Me.GetType, "所有系统模板页发布成功！")
        End If
    End Sub

End Class
