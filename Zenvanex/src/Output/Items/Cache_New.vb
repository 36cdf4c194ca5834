' Renders site pages to static HTML files and builds the URLs that point back at those files. A
' caller sets ID, Page, Type or the date range, then calls CacheHtmlSingle for one page type,
' CacheHtmlMultiple to repeat that for each row of a query, or the custom-template methods. Each
' render copies the instance state onto a SysTag through SetSysTagParams and asks
' Handle_New.GetTemplate for the markup. GetConfigInfor then picks the file name, folder and
' extension from the CachableConfigs entry, and CacheHtml writes the file. Long list runs report
' progress through one shared Progress record and save resume points in PageOutput records. The
' shared Get...Path functions rebuild the same names, so links match the written files.
Imports Zenvanex.Analysis.DataBind
Imports Zenvanex.Analysis.DataBind.Items
Imports Zenvanex.BLL
Imports Zenvanex.DAL

Imports System.IO
Imports System.Text
Imports System.Web
Namespace Output.Items
#Region "实体类 CacheHelper"
    ''' <summary>
    ''' 缓存数据
    ''' </summary>
    ''' <remarks></remarks>
    Public Class Cache_New
        ''' <summary>
        ''' Holds the markup from the most recent GetTemplate call. Each case in CacheHtmlSingle
        ''' replaces it, and CacheHtml writes whatever it holds at that moment, so it must be
        ''' refreshed before every write.
        ''' </summary>
        Private DT_StringBuild As New StringBuilder '缓存内容
        ''' <summary>
        ''' These three fields, together with DT_Cachable, are filled by GetConfigInfor (or by
        ''' CacheCustomSingle for custom templates) and read by the next CacheHtml call.
        ''' GetConfigInfor must therefore run after _ID, _Type and _Page hold the values of the page
        ''' being written.
        ''' </summary>
        Private DT_FileName As String = String.Empty  '缓存文件名称
        Private DT_FileExtension As String = String.Empty '缓存文件扩展名
        Private DT_FilePath As String = String.Empty '缓存物理路径
        ''' <summary>
        ''' Config entry chosen by GetConfigInfor. Its HtmlPath gives the folder and its Extension
        ''' the file suffix of the file about to be written.
        ''' </summary>
        Private DT_Cachable As CachableConfig '缓存配置
        ''' <summary>
        ''' Public separator. The file names built in this class join their parts with the same
        ''' underscore, written as a literal.
        ''' </summary>
        Public Const IdSeparator As String = "_" 'ID中的分隔符
#Region "字段"
        ''' <summary>
        ''' Item key for the page being written: a channel, album, media or user ID, depending on
        ''' the page type. CacheHtmlMultiple overwrites it for each row, so after that call it holds
        ''' the last row's ID.
        ''' </summary>
        Private _ID As String           '播放频道
        Private _Type As Integer           '视频类型
        ''' <summary>
        ''' Page number fed to both the template and the file name. The list loops overwrite it, so
        ''' a caller's Page matters only for single-file types.
        ''' </summary>
        Private _Page As Integer           '播放页码
        ''' <summary>
        ''' Set by the channel and all-video cases before their loops. GetConfigInfor uses it to
        ''' number those files from the end.
        ''' </summary>
        Private _PageCount As Integer           '总页数
        ''' <summary>
        ''' Start and end dates are read only by the ByDateTime branches of CacheHtmlMultiple.
        ''' </summary>
        Private _StartDate As Date    '搜索开始日期
        Private _EndDate As Date    '搜索结束日期
        ''' <summary>
        ''' CacheHtmlSingle declares locals with these same names, which hide these fields, so the
        ''' loops never change them.
        ''' </summary>
        Private listIndexPage As Integer
        Private listCountPage As Integer
#End Region
        ''' <summary>
        ''' Shared by all instances. GetConfigInfor and the static path builders read every file
        ''' location and extension from this collection.
        ''' </summary>
        Public Shared Caches As CachableConfigs = CachableConfigs.GetInstance()

        ''' <summary>
        ''' Each construction reassigns the shared Caches from CachableConfigs.GetInstance, so every
        ''' instance, including ones built earlier, sees the latest result of that call.
        ''' </summary>
        Public Sub New()
            Caches = CachableConfigs.GetInstance()
        End Sub

        ''' <summary>
        ''' 更新单文件缓存
        ''' </summary>
        ''' <param name="pageType">更新的页面类型</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CacheHtmlSingle(ByVal pageType As TemplateType) As Boolean
            ' Single-page types fall out of the Select and share the write step at the end: index,
            ' HD index, the players, user home and Case Else. Every list type loops over its pages
            ' and returns from inside its own case. The method returns False when a render comes
            ' back empty or a player or user-home precondition fails. A file write failure reaches
            ' the caller as an exception from CacheHtml rather than as False.
            Dim returnValue As Boolean = True
            ' One renderer per call. Each case sets its SysTag once, and the list loops reuse that
            ' tag for every page, resetting ID, Type and Page through SetSysTagParams before each
            ' render.
            Dim dtHelper As New Analysis.DataBind.Handle_New
            Dim listIndexPage As Integer   '大班播放频道的索引页
            Dim listCountPage As Integer
            Select Case pageType
                Case TemplateType.首页
                    dtHelper.SysTag = New Analysis.DataBind.Items.Index
                    SetSysTagParams(dtHelper.SysTag)
                    DT_StringBuild = dtHelper.GetTemplate("index")
                    ' Drops the in-memory ASP.NET cache entry keyed "index", so later reads of
                    ' that key have to rebuild it. The HD index case does not touch the cache.
                    HttpContext.Current.Cache.Remove("index")
                    ' Marks the shared progress record as 1 of 1. This happens before the file is
                    ' written by the common step after the Select.
                    Dim progressres2 As Boolean = updateProc(1, 1)


                Case TemplateType.高清首页

                    dtHelper.SysTag = New HDIndex
                    SetSysTagParams(dtHelper.SysTag)
                    DT_StringBuild = dtHelper.GetTemplate("hdindex")
                    Dim progressres2 As Boolean = updateProc(1, 1)

                Case TemplateType.大班播放频道
                    dtHelper.SysTag = New Analysis.DataBind.Items.Channal
                    ' Page count for this channel at 16 items per page. A count of zero or less
                    ' still produces one page, so an empty channel gets a single file.
                    Dim pageCount As Integer = BLL.Media.Provider.Medias.GetPageCountByChannelID(_ID, 16)
                    If pageCount <= 0 Then
                        listCountPage = 1
                    Else
                        listCountPage = pageCount
                    End If
                    ' _PageCount must be set before the loop because GetConfigInfor names these
                    ' files _PageCount - _Page + 1. With 5 pages, loop page 1 writes List_<ID>_0_5
                    ' and loop page 5 writes List_<ID>_0_1.
                    _PageCount = listCountPage

                    ' ID is the property over _ID, so each channel has its own resume record, for
                    ' example "list12" for channel 12.
                    Dim listPageOutPut As BLL.PageOutput.PageOutput = Me.getPageOutByTempName("list" & ID)

                    If listPageOutPut Is Nothing Then
                        listIndexPage = 1
                    Else
                        listIndexPage = listPageOutPut.Page
                    End If
                    Dim k As Integer = 0
                    ' Resumes from the page saved in the PageOutput record named "list" & ID. With
                    ' no record it starts at 1.
                    For listIndexPage = listIndexPage To listCountPage
                        _Page = listIndexPage
                        _Type = 0
                        ' Must follow the _Page and _Type assignments, so the tag renders this
                        ' page and not the previous one.
                        SetSysTagParams(dtHelper.SysTag)
                        DT_StringBuild = dtHelper.GetTemplate("list")
                        '取得文件信息
                        Me.GetConfigInfor(pageType)
                        ' An empty render ends the whole run with False. Pages written earlier
                        ' stay on disk, and the resume record keeps whatever checkpoint was saved
                        ' last.
                        If String.IsNullOrEmpty(DT_StringBuild.ToString) Then
                            returnValue = False
                            Return returnValue
                        End If
                        ' returnValue is overwritten on each page, so after the loop it reflects
                        ' only the last write.
                        returnValue = CacheHtml(DT_StringBuild, DT_FileName, DT_FileExtension, DT_FilePath)


                        ' Saves a checkpoint every 100 pages and on the final page. With 250 pages
                        ' starting at 1, the record is written at 100, 200 and 250. A restart
                        ' begins at the saved page itself, so that page is rendered again.
                        If _Page Mod 100 = 0 Or _Page = pageCount Then
                            Dim o As BLL.PageOutput.PageOutput = BLL.PageOutput.Provider.NewPageOutput
                            Dim s As BLL.PageOutput.PageOutputs = BLL.PageOutput.Provider.PageOutputs
                            ' The first checkpoint creates the record with Numbers 0. The record
                            ' is then fetched back, so later checkpoints in the same loop take the
                            ' update branch with its ID.
                            If listPageOutPut Is Nothing Then

                                o.Numbers = 0
                                o.PageName = "list" & ID
                                ' Page is the property over _Page, so the checkpoint stores the
                                ' page just written.
                                o.Page = Page
                                s.Data = o
                                s.CreateInstance()
                                listPageOutPut = Me.getPageOutByTempName("list" & ID)
                            Else
                                o.ID = listPageOutPut.ID
                                s.Data = o
                                ' Loads the stored row by ID into s.Data. Only its Page is changed
                                ' before UpdateInstance, so PageName and Numbers go back as they
                                ' were loaded.
                                s.SelectSingleInstance()
                                o = s.Data
                                o.Page = Page
                                s.UpdateInstance()
                            End If
                        End If

                    Next
                    Return returnValue

                Case TemplateType.大班播放频道列表

                    dtHelper.SysTag = New Analysis.DataBind.Items.Channels
                    ' Channel-list page count at 16 per page. Math.Max applies the same
                    ' at-least-one-page rule that the If blocks give in the other cases.
                    Dim pageCount As Integer = BLL.MediaChannels.Provider.MediaChannelsService.GetPageCount(16)
                    listCountPage = Math.Max(pageCount, 1)
                    _PageCount = listCountPage

                    Dim listPageOutPut As BLL.PageOutput.PageOutput = Me.getPageOutByTempName("list" & ID)

                    Dim k As Integer = 0
                    ' Always starts at page 1. This list keeps no resume point, and its files are
                    ' numbered forward, Default_0_1 upward.
                    For listIndexPage = 1 To listCountPage
                        _Page = listIndexPage
                        _Type = 0
                        SetSysTagParams(dtHelper.SysTag)
                        DT_StringBuild = dtHelper.GetTemplate("channels")
                        '取得文件信息
                        Me.GetConfigInfor(pageType)
                        If String.IsNullOrEmpty(DT_StringBuild.ToString) Then
                            returnValue = False
                            Return returnValue
                        End If
                        returnValue = CacheHtml(DT_StringBuild, DT_FileName, DT_FileExtension, DT_FilePath)
                        k = k + 1
                        ' Progress counts pages written in this call against the page count from
                        ' the query. For example, it reads 3 of 7 after the third of seven pages.
                        Dim res1 As Boolean = updateProc(k, pageCount)
                    Next
                    Return returnValue
                Case TemplateType.高清播放频道列表

                    dtHelper.SysTag = New Analysis.DataBind.Items.HDChannels
                    ' Unlike the standard channel cases, the page size comes from the tag's own
                    ' PageSize and not from a fixed 16.
                    Dim listCnt As Integer = BLL.HDMediaChannels.Provider.HDMediaChannelsService.GetPageCount(dtHelper.SysTag.PageSize)
                    If listCnt <= 0 Then
                        listCountPage = 1
                    Else
                        listCountPage = listCnt
                    End If
                    Dim k As Integer = 0
                    ' _PageCount is not set in this case. The file name uses _Page directly, so
                    ' files run forward from Default_0_1.
                    For listIndexPage = 1 To listCountPage
                        _Page = listIndexPage
                        _Type = 0
                        SetSysTagParams(dtHelper.SysTag)
                        DT_StringBuild = dtHelper.GetTemplate("hdchannels")

                        '取得文件信息
                        Me.GetConfigInfor(pageType)
                        If String.IsNullOrEmpty(DT_StringBuild.ToString) Then
                            returnValue = False
                            Return returnValue
                        End If
                        returnValue = CacheHtml(DT_StringBuild, DT_FileName, DT_FileExtension, DT_FilePath)
                        k = k + 1
                        Dim res1 As Boolean = updateProc(k, listCountPage)
                    Next
                    Return returnValue
                Case TemplateType.高清播放频道
                    dtHelper.SysTag = New Analysis.DataBind.Items.HDChannal
                    ' Page count for the HD channel in _ID, sized by the HDChannal tag's PageSize.
                    Dim pageCount As Integer = BLL.HDMedia.Provider.HDMedias.GetPageCountByChannelID(_ID, dtHelper.SysTag.PageSize)
                    If pageCount <= 0 Then
                        listCountPage = 1
                    Else
                        listCountPage = pageCount
                    End If
                    _PageCount = listCountPage

                    ' When a record exists, its Page is the final page of an earlier completed
                    ' run. For example, after a 40-page run saved 40, a later run over 45 pages
                    ' renders pages 40 to 45.
                    Dim listPageOutPut As PageOutput.PageOutput = Me.getPageOutByTempName("hdlist" & ID)
                    If listPageOutPut Is Nothing Then
                        listIndexPage = 1
                    Else
                        listIndexPage = listPageOutPut.Page
                    End If
                    ' Same resume logic as the standard channel list, keyed "hdlist" & ID. Without
                    ' a record it starts at 1.
                    For listIndexPage = listIndexPage To listCountPage
                        _Page = listIndexPage
                        _Type = 0
                        SetSysTagParams(dtHelper.SysTag)
                        DT_StringBuild = dtHelper.GetTemplate("hdlist")
                        '取得文件信息
                        Me.GetConfigInfor(pageType)
                        If String.IsNullOrEmpty(DT_StringBuild.ToString) Then
                            returnValue = False
                            Return returnValue
                        End If
                        returnValue = CacheHtml(DT_StringBuild, DT_FileName, DT_FileExtension, DT_FilePath)

                        ' Only the final page saves a checkpoint. A run stopped earlier restarts
                        ' from whatever Page the record already holds, or from 1.
                        If _Page = _PageCount Then
                            Dim o As BLL.PageOutput.PageOutput = BLL.PageOutput.Provider.NewPageOutput
                            Dim s As BLL.PageOutput.PageOutputs = BLL.PageOutput.Provider.PageOutputs

                            If listPageOutPut Is Nothing Then
                                o.Numbers = 0
                                o.PageName = "hdlist" & ID
                                ' _PageCount and Page hold the same value here, because this
                                ' branch runs only once _Page has reached _PageCount.
                                o.Page = _PageCount
                                s.Data = o
                                s.CreateInstance()
                            Else
                                o.ID = listPageOutPut.ID
                                s.Data = o
                                s.SelectSingleInstance()
                                o = s.Data
                                o.Page = Page
                                s.UpdateInstance()
                            End If
                        End If
                    Next
                    Return returnValue
                Case TemplateType.普通播放器
                    ' No row with this ID (no upload date): the video does not exist.
                    If BLL.Media.Provider.Medias.GetUploadDateByID(_ID) = "" Then Return False
                    ' GetConfigInfor builds this file's folder from the same upload date,
                    ' formatted with the player config's PlayerFolderFormat, under HtmlPath.
                    dtHelper.SysTag = New Analysis.DataBind.Items.Player
                    SetSysTagParams(dtHelper.SysTag)
                    DT_StringBuild = dtHelper.GetTemplate("player")

                Case TemplateType.高清播放器
                    ' The same existence check as the standard player, made against the HD media
                    ' table.
                    If BLL.HDMedia.Provider.HDMedias.GetUploadDateByID(_ID) = "" Then Return False
                    dtHelper.SysTag = New Analysis.DataBind.Items.HDPlayer
                    SetSysTagParams(dtHelper.SysTag)
                    DT_StringBuild = dtHelper.GetTemplate("hdplayer")

                Case TemplateType.用户首页
                    ' An empty ID: no user has the name CacheHtml looked up.
                    If String.IsNullOrEmpty(_ID) Then Return False
                    dtHelper.SysTag = New Analysis.DataBind.Items.UserHome
                    SetSysTagParams(dtHelper.SysTag)
                    DT_StringBuild = dtHelper.GetTemplate("userhome")

                Case TemplateType.专辑
                    dtHelper.SysTag = New Analysis.DataBind.Items.Albums
                    ' Album overview pages take their page count from the Albums tag's PageSize.
                    ' This case saves no resume record and reports no progress.
                    Dim listCnt As Integer = BLL.MediaAlbums.Provider.MediaAlbumsService.GetPageCount(dtHelper.SysTag.PageSize)
                    If listCnt <= 0 Then
                        listCountPage = 1
                    Else
                        listCountPage = listCnt
                    End If
                    ' Files are named Default_0_<page> and numbered forward. GetAlbumsPath
                    ' rebuilds the same names.
                    For listIndexPage = 1 To listCountPage
                        _Page = listIndexPage
                        _Type = 0
                        SetSysTagParams(dtHelper.SysTag)
                        DT_StringBuild = dtHelper.GetTemplate("albums")
                        '取得文件信息
                        Me.GetConfigInfor(pageType)
                        If String.IsNullOrEmpty(DT_StringBuild.ToString) Then
                            returnValue = False
                            Return returnValue
                        End If
                        returnValue = CacheHtml(DT_StringBuild, DT_FileName, DT_FileExtension, DT_FilePath)

                    Next
                    Return returnValue
                Case TemplateType.高清专辑列表

                    dtHelper.SysTag = New Analysis.DataBind.Items.HDAlbums
                    ' HD album overview pages follow the album-list pattern but also report
                    ' progress, counted against listCountPage.
                    Dim listCnt As Integer = BLL.HDMediaAlbums.Provider.HDMediaAlbumsService.GetPageCount(dtHelper.SysTag.PageSize)
                    If listCnt <= 0 Then
                        listCountPage = 1
                    Else
                        listCountPage = listCnt
                    End If
                    Dim k As Integer = 0
                    For listIndexPage = 1 To listCountPage
                        _Page = listIndexPage
                        _Type = 0
                        SetSysTagParams(dtHelper.SysTag)
                        DT_StringBuild = dtHelper.GetTemplate("albumshd")
                        '取得文件信息
                        Me.GetConfigInfor(pageType)
                        If String.IsNullOrEmpty(DT_StringBuild.ToString) Then
                            returnValue = False
                            Return returnValue
                        End If
                        returnValue = CacheHtml(DT_StringBuild, DT_FileName, DT_FileExtension, DT_FilePath)
                        k = k + 1
                        Dim res1 As Boolean = updateProc(k, listCountPage)
                    Next
                    Return returnValue
                Case TemplateType.专辑视频列表
                    dtHelper.SysTag = New Analysis.DataBind.Items.Album
                    ' Page count for the album in _ID at 8 items per page. At least one page is
                    ' always written.
                    Dim pageCount As Integer = BLL.Media.Provider.Medias.GetPageCountByAlbumID(_ID, 8)
                    If pageCount <= 0 Then
                        listCountPage = 1
                    Else
                        listCountPage = pageCount
                    End If

                    ' Forward numbering: page 2 of album 7 writes Album_7_0_2, which
                    ' GetAlbumPath(7, False, 0, 2) rebuilds.
                    For listIndexPage = 1 To listCountPage
                        _Page = listIndexPage
                        _Type = 0
                        SetSysTagParams(dtHelper.SysTag)
                        DT_StringBuild = dtHelper.GetTemplate("album")
                        '取得文件信息
                        Me.GetConfigInfor(pageType)
                        If String.IsNullOrEmpty(DT_StringBuild.ToString) Then
                            returnValue = False
                            Return returnValue
                        End If
                        returnValue = CacheHtml(DT_StringBuild, DT_FileName, DT_FileExtension, DT_FilePath)
                    Next
                    Return returnValue
                Case TemplateType.高清专辑视频列表
                    dtHelper.SysTag = New Analysis.DataBind.Items.HDAlbum
                    ' HD album pages are sized by the HDAlbum tag's PageSize. Files are named
                    ' AlbumHD_<ID>_0_<page>, and progress is reported per page.
                    Dim pageCount As Integer = BLL.HDMedia.Provider.HDMedias.GetPageCountByAlbumID(_ID, dtHelper.SysTag.PageSize)
                    If pageCount <= 0 Then
                        listCountPage = 1
                    Else
                        listCountPage = pageCount
                    End If
                    Dim k As Integer = 0
                    For listIndexPage = 1 To listCountPage
                        _Page = listIndexPage
                        _Type = 0
                        SetSysTagParams(dtHelper.SysTag)
                        DT_StringBuild = dtHelper.GetTemplate("albumhd")
                        '取得文件信息
                        Me.GetConfigInfor(pageType)
                        If String.IsNullOrEmpty(DT_StringBuild.ToString) Then
                            returnValue = False
                            Return returnValue
                        End If
                        returnValue = CacheHtml(DT_StringBuild, DT_FileName, DT_FileExtension, DT_FilePath)
                        k = k + 1
                        Dim res1 As Boolean = updateProc(k, listCountPage)
                    Next
                    Return returnValue
                Case TemplateType.全部视频列表

                    dtHelper.SysTag = New Analysis.DataBind.Items.All
                    ' Counts at least one page, at 16 per page, across all media.
                    Dim pageCount As Integer = Math.Max(BLL.Media.Provider.Medias.GetPageCount(16), 1)
                    _PageCount = pageCount

                    ' Reads Page from the "all" record with no Nothing branch, so that record must
                    ' exist before this type is rendered.
                    Dim listPageOutPut As PageOutput.PageOutput = Me.getPageOutByTempName("all")

                    listIndexPage = listPageOutPut.Page
                    Dim k As Integer = 0
                    ' A separate loop variable keeps listIndexPage at the resume page, so the
                    ' progress total below can be computed from it.
                    For pageIndex As Integer = listIndexPage To pageCount
                        _Page = pageIndex
                        _Type = 0
                        SetSysTagParams(dtHelper.SysTag)
                        DT_StringBuild = dtHelper.GetTemplate("all")

                        '取得文件信息
                        Me.GetConfigInfor(pageType)
                        If String.IsNullOrEmpty(DT_StringBuild.ToString) Then
                            returnValue = False
                            Return returnValue
                        End If
                        returnValue = CacheHtml(DT_StringBuild, DT_FileName, DT_FileExtension, DT_FilePath)
                        ' Saves a checkpoint every 30 pages and at the end. Resuming at page 61 of
                        ' 95 saves at 90 and 95 and reports progress out of 35.
                        If _Page Mod 30 = 0 Or _Page = _PageCount Then
                            Dim o As BLL.PageOutput.PageOutput = BLL.PageOutput.Provider.NewPageOutput
                            ' Updates the existing record by its ID. This case never creates one.
                            o.ID = listPageOutPut.ID
                            Dim s As BLL.PageOutput.PageOutputs = BLL.PageOutput.Provider.PageOutputs
                            s.Data = o
                            s.SelectSingleInstance()
                            o = s.Data
                            o.Page = Page
                            s.UpdateInstance()
                        End If
                        k = k + 1
                        ' The progress total is the number of pages from the resume point on.
                        Dim res1 As Boolean = updateProc(k, pageCount - listIndexPage + 1)
                    Next
                    Return returnValue
                Case TemplateType.高清全部视频列表

                    dtHelper.SysTag = New Analysis.DataBind.Items.AllHD
                    Dim pageCount As Integer = Math.Max(BLL.HDMedia.Provider.HDMedias.GetPageCount(dtHelper.SysTag.PageSize), 1)
                    _PageCount = pageCount

                    ' Same precondition as the standard case: an "allhd" record must already
                    ' exist, because its Page is read directly.
                    Dim listPageOutPut As PageOutput.PageOutput = Me.getPageOutByTempName("allhd")

                    listIndexPage = listPageOutPut.Page
                    Dim k As Integer = 0
                    For pageIndex As Integer = listIndexPage To pageCount
                        _Page = pageIndex
                        _Type = 0
                        SetSysTagParams(dtHelper.SysTag)
                        DT_StringBuild = dtHelper.GetTemplate("allhd")

                        '取得文件信息
                        Me.GetConfigInfor(pageType)
                        If String.IsNullOrEmpty(DT_StringBuild.ToString) Then
                            returnValue = False
                            Return returnValue
                        End If
                        returnValue = CacheHtml(DT_StringBuild, DT_FileName, DT_FileExtension, DT_FilePath)
                        ' Checkpoints every 100 pages here, instead of every 30.
                        If _Page Mod 100 = 0 Or _Page = _PageCount Then
                            Dim o As BLL.PageOutput.PageOutput = BLL.PageOutput.Provider.NewPageOutput
                            o.ID = listPageOutPut.ID
                            Dim s As BLL.PageOutput.PageOutputs = BLL.PageOutput.Provider.PageOutputs
                            s.Data = o
                            s.SelectSingleInstance()
                            o = s.Data
                            o.Page = Page
                            s.UpdateInstance()
                        End If
                        k = k + 1
                        Dim res1 As Boolean = updateProc(k, pageCount - listIndexPage + 1)
                    Next
                    Return returnValue
                Case TemplateType.全服点击排行榜调取页面
                    ' The three ranking cases each render a single page and write it inside the
                    ' case. Their config key and file name come from GetOtherTempNameByTempType
                    ' through GetConfigInfor's Case Else, for example "allPinot".
                    dtHelper.SysTag = New Analysis.DataBind.Items.allPinot

                    SetSysTagParams(dtHelper.SysTag)
                    DT_StringBuild = dtHelper.GetTemplate("allPinot")
                    '取得文件信息
                    Me.GetConfigInfor(pageType)
                    If String.IsNullOrEmpty(DT_StringBuild.ToString) Then
                        returnValue = False
                        Return returnValue
                    End If
                    returnValue = CacheHtml(DT_StringBuild, DT_FileName, DT_FileExtension, DT_FilePath)
                    Return returnValue
                Case TemplateType.全服高清点击排行榜
                    dtHelper.SysTag = New Analysis.DataBind.Items.allhdList

                    SetSysTagParams(dtHelper.SysTag)
                    DT_StringBuild = dtHelper.GetTemplate("allhdList")
                    '取得文件信息
                    Me.GetConfigInfor(pageType)
                    If String.IsNullOrEmpty(DT_StringBuild.ToString) Then
                        returnValue = False
                        Return returnValue
                    End If
                    returnValue = CacheHtml(DT_StringBuild, DT_FileName, DT_FileExtension, DT_FilePath)
                    Return returnValue
                Case TemplateType.频道视频点击排行榜
                    dtHelper.SysTag = New Analysis.DataBind.Items.ChanList

                    SetSysTagParams(dtHelper.SysTag)
                    DT_StringBuild = dtHelper.GetTemplate("ChanList")
                    '取得文件信息
                    Me.GetConfigInfor(pageType)
                    If String.IsNullOrEmpty(DT_StringBuild.ToString) Then
                        returnValue = False
                        Return returnValue
                    End If
                    returnValue = CacheHtml(DT_StringBuild, DT_FileName, DT_FileExtension, DT_FilePath)
                    Return returnValue


                Case Else
                    ' Any other type renders with the SysCommon tag under the name from
                    ' GetOtherTempNameByTempType. For example, TemplateType.登录 uses "login" as the
                    ' template name, config key and file name.
                    dtHelper.SysTag = New Analysis.DataBind.Items.SysCommon
                    SetSysTagParams(dtHelper.SysTag)
                    DT_StringBuild = dtHelper.GetTemplate(GetOtherTempNameByTempType(pageType))
            End Select
            '取得文件信息
            Me.GetConfigInfor(pageType)
            ' Reached only by the single-page cases. Every list case has already returned from
            ' inside its own branch.
            If String.IsNullOrEmpty(DT_StringBuild.ToString) Then
                returnValue = False
            Else
                returnValue = CacheHtml(DT_StringBuild, DT_FileName, DT_FileExtension, DT_FilePath)
            End If

            Return returnValue

        End Function



        Function updateProc(ByVal indexPage As Integer, ByVal countPage As Integer) As Boolean
            ' Writes a run's progress to the Progress record with ID 1. Every caller writes that
            ' same record, so nested or concurrent runs overwrite each other's figures and the
            ' last call wins.
            Dim p As BLL.Progress.Progress = BLL.Progress.Provider.NewProgress
            Dim ps As BLL.Progress.ProgressServ = BLL.Progress.Provider.ProgressServ
            p.ID = 1
            p.CountPage = countPage
            p.IndexPage = indexPage
            ps.Data = p
            ps.UpdateInstance()
        End Function

        ''' <summary>
        ''' 更新多文件缓存
        ''' </summary>
        ''' <param name="pageType">更新的页面类型</param>
        ''' <param name="multiType">缓存的ID类型</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CacheHtmlMultiple(ByVal pageType As TemplateType, Optional ByVal multiType As CacheType = CacheType.All) As Boolean
            ' Picks the rows to render, then calls CacheHtmlSingle once per row. Player and
            ' user-home types accept only their listed multiTypes and throw on any other. Channel
            ' and album types act only on CacheType.All.
            Dim table As New DataTable
            ' Name of the column each row's key is read from before rendering.
            Dim pageKey As String = "ID"
            Dim res As Boolean = False
            Select Case pageType
                Case TemplateType.普通播放器

                    Select Case multiType
                        Case CacheType.ByChannel
                            table = BLL.Media.Provider.Medias.GetMediaByChannelID(_ID)
                        Case CacheType.ByDateTime
                            table = BLL.Media.Provider.Medias.GetMediaByTimeSpan(_StartDate, _EndDate)
                        Case CacheType.All
                            Dim al As New ArrayList
                            ' The all-media run covers only rows that are both approved and
                            ' converted, newest ID first.
                            Dim p1 As New SqlWhereParam("IsApproved", True, SqlWhereType.Equal, LogicType.And)
                            Dim p2 As New SqlWhereParam("IsConverted", True, SqlWhereType.Equal, LogicType.And)
                            al.Add(p1)
                            al.Add(p2)
                            table = BLL.Media.Provider.Medias.SelectsInstance(al, "ID DESC")

                        Case Else
                            Throw New Exception("CacheHtmlMultiple Error!")
                    End Select
                Case TemplateType.高清播放器
                    Select Case multiType
                        Case CacheType.ByChannel
                            table = BLL.HDMedia.Provider.HDMedias.GetMediaByChannelID(_ID)
                        Case CacheType.ByDateTime
                            table = BLL.HDMedia.Provider.HDMedias.GetMediaByTimeSpan(_StartDate, _EndDate)
                        Case CacheType.All
                            ' HD players take every row, with no approval or conversion filter.
                            table = BLL.HDMedia.Provider.HDMedias.SelectAllInstance
                        Case Else
                            Throw New Exception("CacheHtmlMultiple Error!")
                    End Select
                Case TemplateType.用户首页
                    Select Case multiType
                        Case CacheType.ByDateTime
                            ' Users in the StartDate to EndDate span as GetUserByTimeSpan selects
                            ' them. Both dates must be set before calling.
                            table = BLL.User.Provider.Users.GetUserByTimeSpan(_StartDate, _EndDate)
                        Case CacheType.All
                            table = BLL.User.Provider.Users.SelectAllInstance
                        Case Else
                            Throw New Exception("CacheHtmlMultiple Error!")
                    End Select
                Case TemplateType.大班播放频道
                    '缓存频道列表
                    Select Case multiType
                        Case CacheType.All
                            ' Each channel row then triggers a full multi-page channel render,
                            ' with its own resume record.
                            table = BLL.MediaChannels.Provider.MediaChannelsService.SelectAllInstance
                    End Select
                Case TemplateType.高清播放频道
                    '缓存频道列表
                    Select Case multiType
                        Case CacheType.All
                            table = BLL.HDMediaChannels.Provider.HDMediaChannelsService.SelectAllInstance
                    End Select
                Case TemplateType.专辑视频列表
                    Select Case multiType
                        Case CacheType.All
                            table = BLL.MediaAlbums.Provider.MediaAlbumsService.SelectAllInstance
                    End Select
                Case TemplateType.高清专辑视频列表
                    Select Case multiType
                        Case CacheType.All
                            table = BLL.HDMediaAlbums.Provider.HDMediaAlbumsService.SelectAllInstance
                    End Select

            End Select
            Dim indexItrators As Integer = 0

            ' _ID is taken from each row's ID column before rendering, so every table above must
            ' have an ID column. An empty table writes nothing and returns True. That includes
            ' any page type or multiType not listed. The first failure stops the
            ' run, and pages already written stay on disk.
            For Each row As DataRow In table.Rows
                _ID = row(pageKey).ToString
                res = CacheHtmlSingle(pageType)
                If Not res Then
                    Return False
                End If
                ' Reports the zero-based row count after each row: 0 of 10 after the first of ten
                ' rows and 9 of 10 after the tenth. Page types whose single render also calls
                ' updateProc rewrite the same record in between.
                Dim updateres As Boolean = updateProc(indexItrators, table.Rows.Count)
                indexItrators = indexItrators + 1
            Next

            Return True
        End Function

        ''' <summary>
        ''' 更新单自定义文件缓存
        ''' </summary>
        ''' <param name="tempName">模板名称</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CacheCustomSingle(ByVal tempName As String) As Boolean
            ' Renders one non-system template by name and writes it under /HTML/ plus the
            ' template's FilePath. The extension passed on is empty, so the stored FileName serves
            ' as the whole file name. GetCustomPagePath builds the matching URL from the same two
            ' fields.
            Dim returnValue As Boolean = True
            Dim dtHelper As New Analysis.DataBind.Handle_New
            dtHelper.SysTag = New Analysis.DataBind.Items.Custom


            DT_StringBuild = dtHelper.GetTemplate(tempName, False)

            Dim temp As BLL.Template.Template = BLL.Template.Provider.Templates.GetTemplateByName(tempName)

            DT_FilePath = "/HTML/" & temp.FilePath

            DT_FileName = temp.FileName

            If String.IsNullOrEmpty(DT_StringBuild.ToString) Then
                returnValue = False
            Else
                returnValue = CacheHtml(DT_StringBuild, DT_FileName, "", DT_FilePath)
            End If

            Return returnValue
        End Function

        ''' <summary>
        ''' 更新多自定义文件缓存
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CacheCustomMulti() As Boolean
            ' Renders every template that GetNotSystemTemp returns, keyed by its Name column. It
            ' stops at the first one that renders empty; files written before it stay, and no
            ' progress is reported.
            Dim res As Boolean = False
            Dim table As New DataTable
            table = BLL.Template.Provider.Templates.GetNotSystemTemp()

            For Each row As DataRow In table.Rows
                res = CacheCustomSingle(row("Name").ToString)
                If Not res Then
                    Return False
                End If
            Next

            Return True
        End Function

        ''' <summary>
        ''' 取得缓存参数
        ''' </summary>
        ''' <param name="type">更新的页面类型</param>
        ''' <remarks></remarks>
        Private Sub GetConfigInfor(ByVal type As TemplateType)
            ' Chooses the config key, file name and folder for the page described by _ID, _Type,
            ' _Page and _PageCount, then takes the extension from the chosen config. Every key
            ' used must exist in CachableConfigs, because HtmlPath and Extension are read from the
            ' result directly.
            Select Case type
                Case TemplateType.首页
                    DT_Cachable = Caches.GetConfigByKey("index")
                    DT_FileName = "default"
                    DT_FilePath = DT_Cachable.HtmlPath
                Case TemplateType.高清首页
                    DT_Cachable = Caches.GetConfigByKey("hdindex")
                    DT_FileName = "default"
                    DT_FilePath = DT_Cachable.HtmlPath
                Case TemplateType.大班播放频道
                    DT_Cachable = Caches.GetConfigByKey("list")
                    ' Reverse numbering: with 12 pages, loop page 3 gives List_<ID>_0_10 (12 - 3 +
                    ' 1).
                    DT_FileName = "List_" & _ID.ToString & "_" & _Type.ToString & "_" & (_PageCount - _Page + 1).ToString
                    DT_FilePath = DT_Cachable.HtmlPath
                Case TemplateType.高清播放频道
                    DT_Cachable = Caches.GetConfigByKey("hdlist")
                    DT_FileName = "HDList_" & _ID.ToString & "_" & _Type.ToString & "_" & (_PageCount - _Page + 1).ToString
                    DT_FilePath = DT_Cachable.HtmlPath
                Case TemplateType.普通播放器
                    DT_Cachable = Caches.GetConfigByKey("player")
                    DT_FileName = "Player_" & _ID.ToString
                    ' Player files sit under HtmlPath plus folder text derived from the upload
                    ' date in the config's PlayerFolderFormat. GetPagePath repeats this to link to
                    ' the file.
                    DT_FilePath = DT_Cachable.HtmlPath & BLL.Media.Provider.Medias.GetUploadDateByID(_ID.ToString, DT_Cachable.PlayerFolderFormat)
                Case TemplateType.高清播放器
                    DT_Cachable = Caches.GetConfigByKey("hdplayer")
                    DT_FileName = "HDPlayer_" & _ID.ToString
                    DT_FilePath = DT_Cachable.HtmlPath & BLL.HDMedia.Provider.HDMedias.GetUploadDateByID(_ID.ToString, DT_Cachable.PlayerFolderFormat)
                Case TemplateType.用户首页
                    DT_Cachable = Caches.GetConfigByKey("userhome")
                    DT_FileName = "UserHome_" & _ID.ToString
                    DT_FilePath = DT_Cachable.HtmlPath
                Case TemplateType.专辑
                    DT_Cachable = Caches.GetConfigByKey("albums")
                    ' Several types share the Default_<type>_<page> pattern, so only the HtmlPath
                    ' of each config keeps those files apart.
                    DT_FileName = "Default_" & _Type.ToString & "_" & _Page.ToString
                    DT_FilePath = DT_Cachable.HtmlPath
                Case TemplateType.高清专辑列表
                    DT_Cachable = Caches.GetConfigByKey("albumshd")
                    DT_FileName = "Default_" & _Type.ToString & "_" & _Page.ToString
                    DT_FilePath = DT_Cachable.HtmlPath
                Case TemplateType.专辑视频列表
                    DT_Cachable = Caches.GetConfigByKey("album")
                    DT_FileName = "Album_" & _ID.ToString & "_" & _Type.ToString & "_" & _Page.ToString
                    DT_FilePath = DT_Cachable.HtmlPath
                Case TemplateType.高清专辑视频列表
                    DT_Cachable = Caches.GetConfigByKey("albumhd")
                    DT_FileName = "AlbumHD_" & _ID.ToString & "_" & _Type.ToString & "_" & _Page.ToString
                    DT_FilePath = DT_Cachable.HtmlPath
                Case TemplateType.大班播放频道列表
                    DT_Cachable = Caches.GetConfigByKey("channels")
                    DT_FileName = "Default_" & _Type.ToString & "_" & _Page.ToString
                    DT_FilePath = DT_Cachable.HtmlPath
                Case TemplateType.高清播放频道列表
                    DT_Cachable = Caches.GetConfigByKey("hdchannels")
                    DT_FileName = "Default_" & _Type.ToString & "_" & _Page.ToString
                    DT_FilePath = DT_Cachable.HtmlPath

                Case TemplateType.全部视频列表
                    DT_Cachable = Caches.GetConfigByKey("all")
                    ' Reverse numbering, as for channels: with 95 pages, loop page 1 writes
                    ' Default_0_95 and loop page 95 writes Default_0_1.
                    DT_FileName = "Default_" & _Type.ToString & "_" & (_PageCount - _Page + 1).ToString
                    DT_FilePath = DT_Cachable.HtmlPath
                Case TemplateType.高清全部视频列表
                    DT_Cachable = Caches.GetConfigByKey("allhd")
                    DT_FileName = "Default_" & _Type.ToString & "_" & (_PageCount - _Page + 1).ToString
                    DT_FilePath = DT_Cachable.HtmlPath
                Case Else
                    ' The template name serves as both the config key and the file name.
                    Dim name As String = GetOtherTempNameByTempType(type)
                    DT_Cachable = Caches.GetConfigByKey(name)
                    DT_FileName = name
                    DT_FilePath = DT_Cachable.HtmlPath
            End Select
            ' Every branch has set DT_Cachable by this point, so the extension always comes from
            ' the config chosen above.
            DT_FileExtension = DT_Cachable.Extension
        End Sub

        ''' <summary>
        ''' 设置系统标记参数
        ''' </summary>
        ''' <param name="sysTag"></param>
        ''' <remarks></remarks>
        Private Sub SetSysTagParams(ByRef sysTag As ISysTag)
            ' Copies the instance's ID, Type and Page onto the tag. Each render calls this after
            ' updating those fields, because the tag keeps the values it was given.
            sysTag.ID = _ID
            sysTag.Type = _Type
            sysTag.Page = _Page
        End Sub

        ''' <summary>
        ''' 其他页面
        ''' </summary>
        ''' <param name="pageType"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function GetOtherTempNameByTempType(ByVal pageType As TemplateType) As String
            ' Maps a template type to the name used for its template, config key and file. The
            ' last group uses the enum member name in lower case; for example,
            ' TemplateType.MicroBlogList gives "microbloglist". A type not listed leaves the
            ' result Nothing.
            Dim returnValue As String
            Select Case pageType
                Case TemplateType.登录
                    returnValue = "login"
                Case TemplateType.注册
                    returnValue = "register"
                Case TemplateType.帮助
                    returnValue = "help"
                Case TemplateType.搜索
                    returnValue = "search"
                Case TemplateType.服务条款
                    returnValue = "clause"
                Case TemplateType.忘记密码
                    returnValue = "forgetpassword"
                Case TemplateType.联系我们
                    returnValue = "contactus"
                Case TemplateType.快速邮寄广告投放表单
                    returnValue = "ad"
                Case TemplateType.快速邮寄新闻线索表单
                    returnValue = "duty"
                Case TemplateType.相关业务
                    returnValue = "services"
                Case TemplateType.网站地图
                    returnValue = "sitemap"
                Case TemplateType.关于我们
                    returnValue = "aboutus"
                Case TemplateType.全服点击排行榜调取页面
                    returnValue = "allPinot"
                Case TemplateType.全服高清点击排行榜
                    returnValue = "allhdList"
                Case TemplateType.频道视频点击排行榜
                    returnValue = "ChanList"
                Case TemplateType.Special, TemplateType.SpecialContent, TemplateType.NewsList, TemplateType.News, TemplateType.CommentList, TemplateType.Picture, TemplateType.PicturesList, TemplateType.Pictures, TemplateType.Live, TemplateType.Column, TemplateType.Music, TemplateType.MusicPlay, TemplateType.Link, TemplateType.MicroBlogList
                    returnValue = pageType.ToString.ToLower
            End Select
            Return returnValue
        End Function

#Region "缓存"
        ''' <summary>
        ''' 创建单文件缓存
        ''' </summary>
        ''' <param name="fileString">缓存内容</param>
        ''' <param name="fileName">缓存文件名称</param>
        ''' <param name="fileExt">缓存文件扩展名</param>
        ''' <param name="filePath">缓存物理路径</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function CacheHtml(ByVal fileString As StringBuilder, ByVal fileName As String, ByVal fileExt As String, ByVal filePath As String) As Boolean
            ' Maps the virtual folder to a disk path, creates the folder if it is absent and
            ' writes the markup as UTF-8. filePath arrives without a trailing slash; one is added
            ' after MapPath. An error is rethrown after creBool is cleared, so callers get True or
            ' an exception, never False.
            Dim CacheFileName As String = Nothing
            Dim creBool As Boolean = True
            Dim CacheFilePath As String = HttpContext.Current.Server.MapPath(filePath) & "/"
            CacheFileName = fileName & fileExt
            Try
                If Not Directory.Exists(CacheFilePath) Then
                    Directory.CreateDirectory(CacheFilePath)
                End If
                ' File.Create truncates an existing file, so a rerun overwrites the page in place.
                Dim filestream As FileStream = File.Create(CacheFilePath & CacheFileName)
                Dim streamwrite As StreamWriter = New StreamWriter(filestream, System.Text.Encoding.GetEncoding("utf-8"))
                streamwrite.Write(fileString.ToString)
                streamwrite.Flush()
                streamwrite.Close()
            Catch ex As Exception
                creBool = False
                Throw ex
            End Try

            Return creBool

        End Function
        ''' <summary>
        ''' 取得图片路径
        ''' </summary>
        ''' <param name="id">视频id</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetImgPath(ByVal id As String, Optional ByVal isHD As Boolean = False) As String
            ' Falls back to the placeholder image only when the lookup yields Nothing. An empty
            ' string is returned as it is, unlike in GetChanImgPath.
            Dim img As String
            If isHD Then
                img = BLL.HDMedia.Provider.HDMedias.GetImgUrl(id)
            Else
                img = BLL.Media.Provider.Medias.GetImgUrl(id)
            End If
            If img Is Nothing Then
                img = "/Skins/default/images/nothing.jpg"
            End If
            Return img
        End Function

        Public Shared Function GetChanImgPath(ByVal img As String) As String

            ' Both Nothing and an empty string get the placeholder image.
            If img Is Nothing Or img = "" Then
                img = "/Skins/default/images/nothing.jpg"
            End If
            Return img
        End Function

        ''' <summary>
        ''' 取得播放页面路径
        ''' </summary>
        ''' <param name="id">播放的视频id</param>
        ''' <param name="isHD">是否为高清吧文件</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetPagePath(ByVal id As String, Optional ByVal isHD As Boolean = False) As String
            ' Returns an empty string for a missing ID. Otherwise it rebuilds the player file
            ' location the same way GetConfigInfor does: HtmlPath, the upload-date folder, a
            ' slash, Player_ or HDPlayer_ plus the ID, then the config extension. For example, ID
            ' 42 without HD gives <HtmlPath><date folder>/Player_42<Extension>.
            If id Is Nothing Or "" = id Then
                Return ""
            End If
            Dim configer As CachableConfig
            Dim path As String = ""
            Dim fileName As String = ""

            If isHD Then
                configer = CachableConfigs.GetInstance().GetConfigByKey("hdplayer")
                path = configer.HtmlPath & BLL.HDMedia.Provider.HDMedias.GetUploadDateByID(id.ToString, configer.PlayerFolderFormat)
                fileName = "HDPlayer_" & id.ToString
            Else
                configer = CachableConfigs.GetInstance().GetConfigByKey("player")
                path = configer.HtmlPath & BLL.Media.Provider.Medias.GetUploadDateByID(id.ToString, configer.PlayerFolderFormat)
                fileName = "Player_" & id.ToString
            End If
            path = path & "/" & fileName & configer.Extension

            Return path
        End Function
        ''' <summary>
        ''' 取得专辑页面路径
        ''' </summary>
        ''' <param name="id"></param>
        ''' <param name="isHD"></param>
        ''' <param name="type">指定视频类型</param>
        ''' <param name="page">分页</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetAlbumPath(ByVal id As String, Optional ByVal isHD As Boolean = False, Optional ByVal type As Integer = 0, Optional ByVal page As Integer = 1) As String
            ' Matches the Album_ and AlbumHD_ names written by the album video cases. Those number
            ' pages forward, so page 1 here is the first rendered page.
            If id Is Nothing Or "" = id Then
                Return ""
            End If
            Dim configer As CachableConfig
            Dim path As String = ""
            Dim fileName As String = ""

            If isHD Then
                configer = CachableConfigs.GetInstance().GetConfigByKey("albumhd")
                path = configer.HtmlPath
                fileName = "AlbumHD_" & id.ToString & "_" & type.ToString & "_" & page.ToString
            Else
                configer = CachableConfigs.GetInstance().GetConfigByKey("album")

                path = configer.HtmlPath
                fileName = "Album_" & id.ToString & "_" & type.ToString & "_" & page.ToString
            End If
            ' Adds a slash only when HtmlPath lacks one, so a configured trailing slash is not
            ' doubled.
            If Not path.EndsWith("/") Then
                path = path & "/"
            End If

            path = path & fileName & configer.Extension
            Return path
        End Function

        ''' <summary>
        ''' 取得频道页面路径
        ''' </summary>
        ''' <param name="id"></param>
        ''' <param name="isHD"></param>
        ''' <param name="type"></param>
        ''' <param name="page"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetChannelPath(ByVal id As String, Optional ByVal isHD As Boolean = False, Optional ByVal type As Integer = 0, Optional ByVal page As Integer = 1) As String
            ' Builds List_ and HDList_ names, which were written with reverse numbering, so the
            ' page argument is the file suffix. With 5 pages, page 5 here opens the file rendered
            ' from loop page 1.
            If id Is Nothing Or "" = id Then
                Return ""
            End If
            Dim configer As CachableConfig
            Dim path As String = ""
            Dim fileName As String = ""

            If isHD Then
                configer = CachableConfigs.GetInstance().GetConfigByKey("hdlist")
                path = configer.HtmlPath
                fileName = "HDList_" & id.ToString & "_" & type.ToString & "_" & page.ToString
            Else
                configer = CachableConfigs.GetInstance().GetConfigByKey("list")

                path = configer.HtmlPath
                fileName = "List_" & id.ToString & "_" & type.ToString & "_" & page.ToString
            End If
            If Not path.EndsWith("/") Then
                path = path & "/"
            End If

            path = path & fileName & configer.Extension
            Return path
        End Function
        ''' <summary>
        ''' 取得所有视频页面的路径
        ''' </summary>
        ''' <param name="type">视频类型 </param>
        ''' <param name="isHD">是否为高清吧视频 </param>
        ''' <param name="page">分页 </param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetAllVediosPath(ByVal type As Integer, Optional ByVal isHD As Boolean = False, Optional ByVal page As Integer = 1) As String
            ' Uses the same reverse-numbered naming as the channel paths: page 1 is the file
            ' written last in a full run. No ID check is needed, because these names carry no ID.
            Dim configer As CachableConfig
            Dim path As String = ""
            Dim fileName As String = ""

            If isHD Then
                configer = CachableConfigs.GetInstance().GetConfigByKey("allhd")
                path = configer.HtmlPath
                fileName = "Default_" & type.ToString & "_" & page.ToString
            Else
                configer = CachableConfigs.GetInstance().GetConfigByKey("all")
                path = configer.HtmlPath
                fileName = "Default_" & type.ToString & "_" & page.ToString
            End If
            If Not path.EndsWith("/") Then
                path = path & "/"
            End If

            path = path & fileName & configer.Extension
            Return path
        End Function

        ''' <summary>
        ''' 返回大班全服点击排行榜
        ''' </summary>
        ''' <param name="isHD"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function getAllPiontPath(Optional ByVal isHD As Boolean = False) As String
            ' Returns fixed URLs to the ranking pages, with query text selecting page 1 and the
            ' Point sort column. isHD switches the page file from allPinot.htm to allhdList.htm.
            If isHD Then
                Return "/html/allhdList.htm?action=GetPageData&PageNo=1&type=media&oder=Point"
            End If
            Return "/html/allPinot.htm?action=GetPageData&PageNo=1&type=media&oder=Point"
        End Function


        ''' <summary>
        ''' 返回大班全服总播放量排行榜
        ''' </summary>
        ''' <param name="isHD"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function getAllCountPath(Optional ByVal isHD As Boolean = False) As String
            ' The same two ranking pages, sorted by TotalView instead of Point.
            If isHD Then
                Return "/html/allhdList.htm?action=GetPageData&PageNo=1&type=media&oder=TotalView"
            End If
            Return "/html/allPinot.htm?action=GetPageData&PageNo=1&type=media&oder=TotalView"
        End Function
        ''' <summary>
        ''' 返回频道视频读取点击量排行
        ''' </summary>
        ''' <param name="id"></param>
        ''' <param name="isHD"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function getChanListPinotPath(ByVal id As String, Optional ByVal isHD As Boolean = False) As String
            ' The id is appended exactly as given. isHD changes only the query type to HDmedia;
            ' the page stays ChanList.htm.
            If isHD Then
                Return "/html/ChanList.htm?action=GetPageData&PageNo=1&type=HDmedia&oder=Point&id=" & id
            End If
            Return "/html/ChanList.htm?action=GetPageData&PageNo=1&type=media&oder=Point&id=" & id
        End Function

        ''' <summary>
        ''' 返回频道视频播放总量
        ''' </summary>
        ''' <param name="id"></param>
        ''' <param name="isHD"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function getChanListCountPath(ByVal id As String, Optional ByVal isHD As Boolean = False) As String
            ' The channel view-total counterpart of getChanListPinotPath, sorted by TotalView.
            If isHD Then
                Return "/html/ChanList.htm?action=GetPageData&PageNo=1&type=HDmedia&oder=TotalView&id=" & id
            End If
            Return "/html/ChanList.htm?action=GetPageData&PageNo=1&type=media&oder=TotalView&id=" & id
        End Function

        ''' <summary>
        ''' 取得频道视频路径
        ''' </summary>
        ''' <param name="id"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetAudioPath(ByVal id As String) As String
            ' Loads the media row, finds its file server by ServerID and joins the server Domain,
            ' Uploads and the file name with backslashes. A backslash is added after Domain only
            ' when it is missing. For example, Domain D:\files with file a and extension .mp3
            ' gives D:\files\Uploads\a.mp3.
            Dim media As BLL.Media.Media = BLL.Media.Provider.Medias.GetMediaById(id)
            Dim fileName As String = media.FileName
            Dim fileExt As String = media.FileExt
            Dim fileServer As BLL.Server.Server = BLL.Server.Provider.Servers.GetFileServer(media.ServerID.ToString)
            Return IIf(fileServer.Domain.EndsWith("\"), fileServer.Domain, fileServer.Domain & "\").ToString & "Uploads\" & fileName & fileExt
        End Function
        ''' <summary>
        ''' 取得自定义模板页面
        ''' </summary>
        ''' <param name="id">模板主键</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetCustomPagePath(ByVal id As String) As String
            ' Counterpart of the location CacheCustomSingle writes: "/HTML/", FilePath, "/" and
            ' FileName. Returns an empty string when no template has this ID.
            Dim template As BLL.Template.Template = BLL.Template.Provider.Templates.GetTemplateByID(id)
            If template Is Nothing Then
                Return ""
            Else
                Return "/HTML/" & template.FilePath & "/" & template.FileName

            End If
        End Function

        ''' <summary>
        ''' Fixed strings that are not read from the index configs. Changing those configs' HtmlPath
        ''' or Extension does not change these links.
        ''' </summary>
        Public Shared Function GetHDIndexPath() As String
            Return "/html/hd/default.htm"
        End Function
        Public Shared Function GetIndexPath() As String
            Return "/html/default.htm"
        End Function
        Public Shared Function getChanIndex() As String
            Return PathCollection.Channels
        End Function

        ''' <summary>
        ''' 取得频道或高清呗频道路径
        ''' </summary>
        ''' <param name="isHD">是否为高清吧页面 </param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetChannelsPath(Optional ByVal isHD As Boolean = False, Optional ByVal type As Integer = 0, Optional ByVal page As Integer = 1) As String
            ' Builds Default_<type>_<page> in the hdchannels or channels folder, matching the
            ' channel-list branches of GetConfigInfor.
            Dim configer As CachableConfig
            Dim path As String = ""
            Dim fileName As String = ""

            If isHD Then
                configer = CachableConfigs.GetInstance().GetConfigByKey("hdchannels")
                path = configer.HtmlPath
                ' Channel list files are numbered forward from the loop page, starting at
                ' Default_<type>_1.
                fileName = "Default_" & type.ToString & "_" & page.ToString
            Else
                configer = CachableConfigs.GetInstance().GetConfigByKey("channels")
                path = configer.HtmlPath
                fileName = "Default_" & type.ToString & "_" & page.ToString
            End If
            If Not path.EndsWith("/") Then
                path = path & "/"
            End If

            path = path & fileName & configer.Extension
            Return path
        End Function
        ''' <summary>
        ''' 取得专辑或高清吧专辑路径
        ''' </summary>
        ''' <param name="isHD"></param>
        ''' <param name="type">针对专辑视频类型</param>
        ''' <param name="page">分页</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetAlbumsPath(Optional ByVal isHD As Boolean = False, Optional ByVal type As Integer = 0, Optional ByVal page As Integer = 1) As String
            ' The same pattern for album overview pages, using the albumshd or albums config.
            Dim configer As CachableConfig
            Dim path As String = ""
            Dim fileName As String = ""

            If isHD Then
                configer = CachableConfigs.GetInstance().GetConfigByKey("albumshd")
                path = configer.HtmlPath
                fileName = "Default_" & type.ToString & "_" & page.ToString

            Else
                configer = CachableConfigs.GetInstance().GetConfigByKey("albums")
                path = configer.HtmlPath
                fileName = "Default_" & type.ToString & "_" & page.ToString
            End If
            If Not path.EndsWith("/") Then
                path = path & "/"
            End If

            path = path & fileName & configer.Extension

            Return path
        End Function


        Public Function getPageOutByTempName(ByVal name As String) As BLL.PageOutput.PageOutput
            ' Finds the resume record whose PageName equals name. Rows come back newest ID first
            ' and only the first is copied, so with duplicate names the highest ID wins. Returns
            ' Nothing when no row matches; the channel cases test for that, while the all-video
            ' cases read the result directly.
            Dim t As BLL.PageOutput.PageOutput = BLL.PageOutput.Provider.NewPageOutput
            t.PageName = name
            Dim ts As BLL.PageOutput.PageOutputs = BLL.PageOutput.Provider.PageOutputs
            ts.Data = t
            Dim al As New ArrayList
            Dim p As New SqlWhereParam("PageName", name, SqlWhereType.Equal, LogicType.And)
            al.Add(p)
            Dim table As New DataTable
            table = ts.SelectsInstance(al, "ID DESC")
            If table.Rows.Count > 0 Then
                t.ID = CInt(table.Rows(0)("ID"))
                t.PageName = table.Rows(0)("PageName").ToString
                t.Numbers = CInt(table.Rows(0)("Numbers"))
                t.Page = CInt(table.Rows(0)("Page"))
                Return t
            Else
                Return Nothing
            End If
        End Function

        Public Shared Function GetUserImgByUserName(ByVal username As String) As String
            Return BLL.User.Provider.Users.GetUserImgPathByUserName(username)
        End Function

        ''' <summary>
        ''' Selects the channel, album, media or user for the next render. CacheHtmlMultiple sets it
        ''' for each row.
        ''' </summary>
        Public Property ID() As String
            Get
                Return _ID
            End Get
            Set(ByVal Value As String)
                _ID = Value
            End Set
        End Property
        ''' <summary>
        ''' Copied to the tag on every render. The list loops overwrite it, so it matters only for
        ''' single-page types.
        ''' </summary>
        Public Property Page() As Integer
            Get
                Return _Page
            End Get
            Set(ByVal Value As Integer)
                _Page = Value
            End Set
        End Property
        ''' <summary>
        ''' List loops always reset this to 0. Single-page types pass the caller's value to the tag
        ''' unchanged.
        ''' </summary>
        Public Property [Type]() As Integer
            Get
                Return _Type
            End Get
            Set(ByVal Value As Integer)
                _Type = Value
            End Set
        End Property

        ''' <summary>
        ''' Start and end dates bound the ByDateTime selections in CacheHtmlMultiple and are read
        ''' nowhere else.
        ''' </summary>
        Public Property StartDate() As Date
            Get
                Return _StartDate
            End Get
            Set(ByVal Value As Date)
                _StartDate = Value
            End Set
        End Property

        Public Property EndDate() As Date
            Get
                Return _EndDate
            End Get
            Set(ByVal Value As Date)
                _EndDate = Value
            End Set
        End Property

#End Region
    End Class
#End Region
End Namespace
