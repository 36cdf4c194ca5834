' Edits the settings file DT_ConvertServer.Config through a Windows form of text boxes and check
' boxes. ConfigLoad copies each add element under the appSettings root into its matching control
' when the form opens and when Reload is pressed. ConfigSave rebuilds the whole file from the
' controls when Save is pressed, so the controls are the only state the two methods share. The
' other handlers fill controls without touching the file: a database dialog, per-field folder
' pickers, and a one-click setup that derives the connection string and folders from a chosen site
' root. Nothing reaches disk until ConfigSave runs.
Imports System.IO
Imports System.Xml

Public Class FormMain

#Region "窗体加载事件"

    ''' <summary>
    ''' 窗体加载事件
    ''' </summary>
    Private Sub FormMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Fills the controls before the form appears; if the file is missing, only a message is
        ' shown and the controls keep whatever they already held.
        ConfigLoad()
    End Sub

    ''' <summary>
    ''' 重新加载配置文件
    ''' </summary>
    Private Sub Btn_Reload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Reload.Click
        ' Re-reads the file over the current control values, so an unsaved edit to any key present
        ' in the file is lost, while a control whose key is absent from the file keeps its edited
        ' value.
        ConfigLoad()
    End Sub

    ''' <summary>
    ''' 将配置保存到配置文件
    ''' </summary>
    Private Sub Btn_Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Save.Click
        ' Replaces the file's previous content entirely rather than merging with it, so any entry
        ' or comment that ConfigSave does not write itself is dropped.
        ConfigSave()
    End Sub

#End Region

    ''' <summary>
    ''' 保存配置信息
    ''' </summary>
    Private Sub ConfigSave()
        ' A relative name, so it resolves against the process's current directory; ConfigLoad uses
        ' the same literal, and both must change together.
        Dim configPath As String = "DT_ConvertServer.Config"           ' 配置文件的名称
        Dim xmlWriter As XmlTextWriter       ' XML写入器

        ' 创建或打开配置文件，如果无法创建和打开配置文件，则返回无法访问提示
        Try
            ' Opening the writer on a path creates the file or truncates an existing one, so only
            ' a failure to open, such as a locked or read-only file, returns with the old content
            ' intact.
            xmlWriter = New XmlTextWriter(configPath, System.Text.Encoding.UTF8)
        Catch ex As Exception
            MsgBox("无法创建或打开配置文件！", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "鼎太播客提示：")
            Return
        End Try

        Try
            ' Indented output puts each comment and add element on its own line, indented by two
            ' copies of the character set below per nesting level.
            xmlWriter.Formatting = Formatting.Indented
            xmlWriter.IndentChar = ChrW(12288)                          ' 设定缩进字符
            xmlWriter.Indentation = 2                                   ' 设定缩进数量

            ' 写入开始标签
            xmlWriter.WriteStartDocument()
            ' ConfigLoad finds this root with SelectSingleNode("appSettings"), so renaming it here
            ' stops loading from working.
            xmlWriter.WriteStartElement("appSettings")

            ' Every entry follows the same pattern of an XML comment then an add element with key
            ' and value attributes; ConfigLoad skips the comments and matches keys regardless of
            ' order or case, so entries can be reordered freely.
            xmlWriter.WriteComment(" 服务轮询间隔时间（单位：秒） ")
            xmlWriter.WriteStartElement("add")
            ' Keys are written raw; the text box values go through WriteString, which escapes a
            ' double quote, & or <, so XmlDocument.Load reads them back as typed.
            xmlWriter.WriteStartAttribute("key", String.Empty)
            xmlWriter.WriteRaw("TimerInterval")
            xmlWriter.WriteEndAttribute()
            xmlWriter.WriteStartAttribute("value", String.Empty)
            ' Text is stored exactly as typed with no numeric check, so a non-numeric interval is
            ' saved and read back unchanged.
            xmlWriter.WriteString(Txt_TimerInterval.Text)
            xmlWriter.WriteEndAttribute()
            xmlWriter.WriteEndElement()

            xmlWriter.WriteComment(" 最大线程数（允许服务器同时转换的文件数） ")
            xmlWriter.WriteStartElement("add")
            xmlWriter.WriteStartAttribute("key", String.Empty)
            xmlWriter.WriteRaw("MaxThread")
            xmlWriter.WriteEndAttribute()
            xmlWriter.WriteStartAttribute("value", String.Empty)
            xmlWriter.WriteString(Txt_MaxThread.Text)
            xmlWriter.WriteEndAttribute()
            xmlWriter.WriteEndElement()

            xmlWriter.WriteComment(" 是否开启 DEBUG 调试功能（ 0 - 关闭， 1 - 开启 ） ")
            xmlWriter.WriteStartElement("add")
            xmlWriter.WriteStartAttribute("key", String.Empty)
            xmlWriter.WriteRaw("IsDebug")
            xmlWriter.WriteEndAttribute()
            xmlWriter.WriteStartAttribute("value", String.Empty)
            ' Check boxes are stored as the digits 1 and 0, which ConfigLoad reads back both
            ' through CBool for IsDebug and through the = "1" comparison for the other flags.
            If Chk_IsDebug.Checked = True Then
                xmlWriter.WriteRaw("1")
            Else
                xmlWriter.WriteRaw("0")
            End If
            xmlWriter.WriteEndAttribute()
            xmlWriter.WriteEndElement()

            xmlWriter.WriteComment(" 数据库链接字符串 ")
            xmlWriter.WriteStartElement("add")
            xmlWriter.WriteStartAttribute("key", String.Empty)
            xmlWriter.WriteRaw("ConnStr")
            xmlWriter.WriteEndAttribute()
            xmlWriter.WriteStartAttribute("value", String.Empty)
            ' This text may have been typed, returned by FormDbSetting, or filled by
            ' parseConnectStr during one-click setup; all three paths end up saved here.
            xmlWriter.WriteString(Txt_ConnStr.Text)
            xmlWriter.WriteEndAttribute()
            xmlWriter.WriteEndElement()

            xmlWriter.WriteComment(" 上传的视频文件路径 ")
            xmlWriter.WriteStartElement("add")
            xmlWriter.WriteStartAttribute("key", String.Empty)
            xmlWriter.WriteRaw("VideoFilePath")
            xmlWriter.WriteEndAttribute()
            xmlWriter.WriteStartAttribute("value", String.Empty)
            xmlWriter.WriteString(Txt_VideoFilePath.Text)
            xmlWriter.WriteEndAttribute()
            xmlWriter.WriteEndElement()

            xmlWriter.WriteComment(" 视频截图保存路径 ")
            xmlWriter.WriteStartElement("add")
            xmlWriter.WriteStartAttribute("key", String.Empty)
            xmlWriter.WriteRaw("ImageFilePath")
            xmlWriter.WriteEndAttribute()
            xmlWriter.WriteStartAttribute("value", String.Empty)
            xmlWriter.WriteString(Txt_ImageFilePath.Text)
            xmlWriter.WriteEndAttribute()
            xmlWriter.WriteEndElement()

            xmlWriter.WriteComment(" FLV / 3GP 转换器路径 ")
            xmlWriter.WriteStartElement("add")
            xmlWriter.WriteStartAttribute("key", String.Empty)
            xmlWriter.WriteRaw("ConvertProviderPath")
            xmlWriter.WriteEndAttribute()
            xmlWriter.WriteStartAttribute("value", String.Empty)
            xmlWriter.WriteString(Txt_ConvertProviderPath.Text)
            xmlWriter.WriteEndAttribute()
            xmlWriter.WriteEndElement()

            xmlWriter.WriteComment(" DGV 转换器路径 ")
            xmlWriter.WriteStartElement("add")
            xmlWriter.WriteStartAttribute("key", String.Empty)
            xmlWriter.WriteRaw("DgvConvertProviderPath")
            xmlWriter.WriteEndAttribute()
            xmlWriter.WriteStartAttribute("value", String.Empty)
            xmlWriter.WriteString(Txt_DgvConvertProviderPath.Text)
            xmlWriter.WriteEndAttribute()
            xmlWriter.WriteEndElement()

            xmlWriter.WriteComment(" FLV 视频文件输出路径 ")
            xmlWriter.WriteStartElement("add")
            xmlWriter.WriteStartAttribute("key", String.Empty)
            xmlWriter.WriteRaw("FlvPath")
            xmlWriter.WriteEndAttribute()
            xmlWriter.WriteStartAttribute("value", String.Empty)
            xmlWriter.WriteString(Txt_FlvPath.Text)
            xmlWriter.WriteEndAttribute()
            xmlWriter.WriteEndElement()

            xmlWriter.WriteComment(" FLV 视频文件输出路径 ")
            xmlWriter.WriteStartElement("add")
            xmlWriter.WriteStartAttribute("key", String.Empty)
            ' A key starting with a digit is acceptable because it is an attribute value, not an
            ' element name.
            xmlWriter.WriteRaw("3gpPath")
            xmlWriter.WriteEndAttribute()
            xmlWriter.WriteStartAttribute("value", String.Empty)
            xmlWriter.WriteString(Txt_3gpPath.Text)
            xmlWriter.WriteEndAttribute()
            xmlWriter.WriteEndElement()

            xmlWriter.WriteComment(" FLV 视频文件输出路径 ")
            xmlWriter.WriteStartElement("add")
            xmlWriter.WriteStartAttribute("key", String.Empty)
            xmlWriter.WriteRaw("DgvPath")
            xmlWriter.WriteEndAttribute()
            xmlWriter.WriteStartAttribute("value", String.Empty)
            xmlWriter.WriteString(Txt_DgvPath.Text)
            xmlWriter.WriteEndAttribute()
            xmlWriter.WriteEndElement()

            xmlWriter.WriteComment(" DGP 种子文件输出路径 ")
            xmlWriter.WriteStartElement("add")
            xmlWriter.WriteStartAttribute("key", String.Empty)
            xmlWriter.WriteRaw("DgpPath")
            xmlWriter.WriteEndAttribute()
            xmlWriter.WriteStartAttribute("value", String.Empty)
            xmlWriter.WriteString(Txt_DgpPath.Text)
            xmlWriter.WriteEndAttribute()
            xmlWriter.WriteEndElement()

            xmlWriter.WriteComment(" MP4 视频文件输出路径 ")
            xmlWriter.WriteStartElement("add")
            xmlWriter.WriteStartAttribute("key", String.Empty)
            xmlWriter.WriteRaw("MP4Path")
            xmlWriter.WriteEndAttribute()
            xmlWriter.WriteStartAttribute("value", String.Empty)
            xmlWriter.WriteString(Txt_MP4Path.Text)
            xmlWriter.WriteEndAttribute()
            xmlWriter.WriteEndElement()

            xmlWriter.WriteComment(" DGV 视频播放网络路径 ")
            xmlWriter.WriteStartElement("add")
            xmlWriter.WriteStartAttribute("key", String.Empty)
            xmlWriter.WriteRaw("DgvUrl")
            xmlWriter.WriteEndAttribute()
            xmlWriter.WriteStartAttribute("value", String.Empty)
            xmlWriter.WriteString(Txt_DgvUrl.Text)
            xmlWriter.WriteEndAttribute()
            xmlWriter.WriteEndElement()

            xmlWriter.WriteComment(" 是否开启 3GP 转换功能（ 0 - 关闭， 1 - 开启 ） ")
            xmlWriter.WriteStartElement("add")
            xmlWriter.WriteStartAttribute("key", String.Empty)
            xmlWriter.WriteRaw("IsTo3GP")
            xmlWriter.WriteEndAttribute()
            xmlWriter.WriteStartAttribute("value", String.Empty)
            If Chk_IsTo3GP.Checked = True Then
                xmlWriter.WriteRaw("1")
            Else
                xmlWriter.WriteRaw("0")
            End If
            xmlWriter.WriteEndAttribute()
            xmlWriter.WriteEndElement()

            xmlWriter.WriteComment(" 是否开启 DGV 转换功能（ 0 - 关闭， 1 - 开启 ） ")
            xmlWriter.WriteStartElement("add")
            xmlWriter.WriteStartAttribute("key", String.Empty)
            xmlWriter.WriteRaw("IsToDGV")
            xmlWriter.WriteEndAttribute()
            xmlWriter.WriteStartAttribute("value", String.Empty)
            If Chk_IsToDGV.Checked = True Then
                xmlWriter.WriteRaw("1")
            Else
                xmlWriter.WriteRaw("0")
            End If
            xmlWriter.WriteEndAttribute()
            xmlWriter.WriteEndElement()

            xmlWriter.WriteComment(" 是否开启 MP4 转换功能（ 0 - 关闭， 1 - 开启 ） ")
            xmlWriter.WriteStartElement("add")
            xmlWriter.WriteStartAttribute("key", String.Empty)
            xmlWriter.WriteRaw("IsToMP4")
            xmlWriter.WriteEndAttribute()
            xmlWriter.WriteStartAttribute("value", String.Empty)
            If Chk_IsToMP4.Checked = True Then
                xmlWriter.WriteRaw("1")
            Else
                xmlWriter.WriteRaw("0")
            End If
            xmlWriter.WriteEndAttribute()
            xmlWriter.WriteEndElement()

            xmlWriter.WriteComment(" 每个视频截取的图片数量 ")
            xmlWriter.WriteStartElement("add")
            xmlWriter.WriteStartAttribute("key", String.Empty)
            xmlWriter.WriteRaw("ImageCount")
            xmlWriter.WriteEndAttribute()
            xmlWriter.WriteStartAttribute("value", String.Empty)
            ' Saved unvalidated like the other text fields; an empty box produces an empty value
            ' attribute.
            xmlWriter.WriteString(Txt_ImageCount.Text)
            xmlWriter.WriteEndAttribute()
            xmlWriter.WriteEndElement()

            xmlWriter.WriteComment(" FLV 视频格式参数设置（依次为）：音频编码率（-ab），音频采样率（-ar），比特率（-b），帧数（-r），播放尺寸（-s） ")
            xmlWriter.WriteStartElement("add")
            xmlWriter.WriteStartAttribute("key", String.Empty)
            xmlWriter.WriteRaw("FlvMeidaInfo")
            xmlWriter.WriteEndAttribute()
            xmlWriter.WriteStartAttribute("value", String.Empty)
            ' The parameter string is stored verbatim; its field order is recorded only in the XML
            ' comment written just above, which ConfigLoad ignores.
            xmlWriter.WriteString(Txt_FlvMeidaInfo.Text)
            xmlWriter.WriteEndAttribute()
            xmlWriter.WriteEndElement()

            xmlWriter.WriteComment(" 3GP 视频格式参数设置（依次为）：音频编码率（-ab），音频采样率（-ar），比特率（-b），帧数（-r），播放尺寸（-s） ")
            xmlWriter.WriteStartElement("add")
            xmlWriter.WriteStartAttribute("key", String.Empty)
            xmlWriter.WriteRaw("3gpMeidaInfo")
            xmlWriter.WriteEndAttribute()
            xmlWriter.WriteStartAttribute("value", String.Empty)
            xmlWriter.WriteString(Txt_3gpMeidaInfo.Text)
            xmlWriter.WriteEndAttribute()
            xmlWriter.WriteEndElement()

            xmlWriter.WriteComment(" 高清 FLV 视频格式参数设置（依次为）：音频编码率（-ab），音频采样率（-ar），比特率（-b），帧数（-r），播放尺寸（-s） ")
            xmlWriter.WriteStartElement("add")
            xmlWriter.WriteStartAttribute("key", String.Empty)
            xmlWriter.WriteRaw("HD_FlvMeidaInfo")
            xmlWriter.WriteEndAttribute()
            xmlWriter.WriteStartAttribute("value", String.Empty)
            xmlWriter.WriteString(Txt_HD_FlvMeidaInfo.Text)
            xmlWriter.WriteEndAttribute()
            xmlWriter.WriteEndElement()

            xmlWriter.WriteComment(" 高清 3GP 视频格式参数设置（依次为）：音频编码率（-ab），音频采样率（-ar），比特率（-b），帧数（-r），播放尺寸（-s） ")
            xmlWriter.WriteStartElement("add")
            xmlWriter.WriteStartAttribute("key", String.Empty)
            xmlWriter.WriteRaw("HD_3gpMeidaInfo")
            xmlWriter.WriteEndAttribute()
            xmlWriter.WriteStartAttribute("value", String.Empty)
            xmlWriter.WriteString(Txt_HD_3gpMeidaInfo.Text)
            xmlWriter.WriteEndAttribute()
            xmlWriter.WriteEndElement()

        Catch ex As Exception
            ' ex.ToString() shows the exception type and stack trace as well as the message. The
            ' Return still runs the Finally block, so the root is closed and the file released,
            ' but the file then holds only the entries written before the failure and no success
            ' message appears.
            MsgBox("配置文件写入错误：" & ex.ToString(), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "鼎太播客提示：")
            Return
        Finally
            ' Runs on both the success and the failure path; it closes appSettings, and Close
            ' releases the file handle so a later ConfigLoad can open the file.
            xmlWriter.WriteEndElement()  ' 写入</appSettings>
            xmlWriter.Flush()
            xmlWriter.Close()
        End Try

        ' Reached only when writing finished without an exception.
        MsgBox("保存成功！", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "鼎太播客提示：")
    End Sub

    ''' <summary>
    ''' 加载配置信息
    ''' </summary>
    Private Sub ConfigLoad()

        ' Resolved against the current directory, which can differ from the executable's folder
        ' when the program is started from elsewhere.
        Dim configPath As String = "DT_ConvertServer.Config"           ' 配置文件的名称

        ' 如果配置文件不存在，则提示并返回
        If Not System.IO.File.Exists(configPath) Then
            MsgBox("无法加载配置文件！请确认文件夹下是否存在 DT_ConvertServer.Config 配置文件！", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "鼎太播客提示：")
            Return
        End If

        Dim doc As XmlDocument = New XmlDocument()
        doc.Load(configPath)

        ' The XPath is relative to the document node, so it matches only a root element named
        ' exactly appSettings; with any other root the result is Nothing and the loop below
        ' throws.
        Dim appSettingNode As XmlNode = doc.SelectSingleNode("appSettings")
        ' Only direct children of the root are visited; comments are skipped and element names are
        ' compared case-insensitively, so ADD also counts.
        For Each settingNode As XmlNode In appSettingNode.ChildNodes
            If settingNode.NodeType <> XmlNodeType.Comment AndAlso settingNode.Name.ToLower = "add" Then
                Dim keyAttribute As XmlAttribute = settingNode.Attributes("key")
                Dim valueAttribute As XmlAttribute = settingNode.Attributes("value")
                ' An add element that lacks either attribute is ignored rather than clearing a
                ' control.
                If keyAttribute IsNot Nothing AndAlso valueAttribute IsNot Nothing Then
                    ' Both sides are lower-cased, so key matching ignores case; an unknown key has
                    ' no effect, and a duplicated key leaves the later entry's value because it is
                    ' assigned last.
                    Select Case keyAttribute.Value.ToLower()
                        Case "ConnStr".ToLower()
                            Txt_ConnStr.Text = valueAttribute.Value
                        Case "VideoFilePath".ToLower()
                            Txt_VideoFilePath.Text = valueAttribute.Value
                        Case "ImageFilePath".ToLower()
                            Txt_ImageFilePath.Text = valueAttribute.Value

                        Case "TimerInterval".ToLower()
                            Txt_TimerInterval.Text = valueAttribute.Value
                        Case "MaxThread".ToLower()
                            Txt_MaxThread.Text = valueAttribute.Value
                        Case "IsDebug".ToLower()
                            ' CBool on a string accepts True/False text or a number, so "1" gives
                            ' True, "0" gives False and "2" also gives True; any other non-numeric
                            ' text throws InvalidCastException, which nothing here catches.
                            Chk_IsDebug.Checked = CBool(valueAttribute.Value)

                        Case "FlvPath".ToLower()
                            Txt_FlvPath.Text = valueAttribute.Value
                        Case "3gpPath".ToLower()
                            Txt_3gpPath.Text = valueAttribute.Value
                        Case "DgvPath".ToLower()
                            Txt_DgvPath.Text = valueAttribute.Value
                        Case "DgpPath".ToLower()
                            Txt_DgpPath.Text = valueAttribute.Value
                        Case "MP4Path".ToLower()
                            Txt_MP4Path.Text = valueAttribute.Value
                        Case "ConvertProviderPath".ToLower()
                            Txt_ConvertProviderPath.Text = valueAttribute.Value
                        Case "DgvConvertProviderPath".ToLower()
                            Txt_DgvConvertProviderPath.Text = valueAttribute.Value
                        Case "DgvUrl".ToLower()
                            Txt_DgvUrl.Text = valueAttribute.Value

                        Case "IsTo3GP".ToLower()
                            ' Unlike IsDebug, only the exact string "1" ticks this box; "2",
                            ' "true" or an empty value all untick it.
                            If valueAttribute.Value = "1" Then
                                Chk_IsTo3GP.Checked = True
                            Else
                                Chk_IsTo3GP.Checked = False
                            End If
                        Case "IsToDGV".ToLower()
                            If valueAttribute.Value = "1" Then
                                Chk_IsToDGV.Checked = True
                            Else
                                Chk_IsToDGV.Checked = False
                            End If
                        Case "IsToMP4".ToLower()
                            If valueAttribute.Value = "1" Then
                                Chk_IsToMP4.Checked = True
                            Else
                                Chk_IsToMP4.Checked = False
                            End If

                        Case "FlvMeidaInfo".ToLower()
                            Txt_FlvMeidaInfo.Text = valueAttribute.Value
                        Case "HD_FlvMeidaInfo".ToLower()
                            Txt_HD_FlvMeidaInfo.Text = valueAttribute.Value

                        Case "3gpMeidaInfo".ToLower()
                            Txt_3gpMeidaInfo.Text = valueAttribute.Value
                        Case "HD_3gpMeidaInfo".ToLower()
                            Txt_HD_3gpMeidaInfo.Text = valueAttribute.Value

                        Case "ImageCount".ToLower()
                            Txt_ImageCount.Text = valueAttribute.Value
                    End Select
                End If
            End If
        Next

    End Sub

#Region "数据库链接设置"

    ''' <summary>
    ''' 数据库链接设置
    ''' </summary>
    Private Sub btnSqlConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConnStr.Click
        ' The dialog is modal, so its connStr field is read only after the user closes it.
        Dim dbContr As New FormDbSetting()
        dbContr.ShowDialog()

        ' An empty connStr leaves the current text untouched; any other value replaces it.
        If dbContr.connStr <> "" Then
            Txt_ConnStr.Text = dbContr.connStr
        End If

        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here
        ' after connStr has been read.
        dbContr.Dispose()
    End Sub
#End Region

#Region "一键添加"

    ''' <summary>
    ''' 一键设置其他路径
    ''' </summary>
    Private Sub btnSetAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetAll.Click

        ' 默认设置描述
        folderDialog.Description = "请选择播客站点的根目录，程序将自动配置！"

        ' 开始获取根目录
        If Windows.Forms.DialogResult.OK = folderDialog.ShowDialog() Then
            ' Cancelling the dialog skips this branch, leaving every control unchanged.
            Dim webRoot As String = folderDialog.SelectedPath
            InitOtherPathByWebRoot(webRoot)
        End If

        ' 清除描述
        folderDialog.Description = ""
    End Sub

    ''' <summary>
    ''' 根据路径解析数据库链接字符串
    ''' </summary>
    Private Function parseConnectStr(ByVal path As String) As String

        ' Returned unchanged when the root has no child named add.
        Dim connectStr As String = ""

        Dim doc As XmlDocument = New XmlDocument()
        ' Throws on malformed content; InitOtherPathByWebRoot confirms that the file exists before
        ' calling, but it does not check the content.
        doc.Load(path)

        ' Only direct children of the root are scanned, and the first one named exactly add
        ' supplies the result; unlike ConfigLoad, the name match is case-sensitive, and any later
        ' add entries are ignored.
        Dim xndList As XmlNodeList = doc.DocumentElement.ChildNodes
        For Each xnd As XmlNode In xndList
            If xnd.Name = "add" Then
                ' If that add element has no connectionString attribute, Attributes returns
                ' Nothing and reading Value throws.
                connectStr = xnd.Attributes("connectionString").Value
                Exit For
            End If
        Next

        parseConnectStr = connectStr

    End Function

    ''' <summary>
    ''' 根据站点的根目录初始化
    ''' </summary>
    Private Sub InitOtherPathByWebRoot(ByVal path As String)
        ' The connection string is taken from the Website subfolder, while the media folders come
        ' from the ServerSite subfolder. For example, root "D:\Pod" gives
        ' "D:\Pod\Zenvanex.Website\App_Data\Config\System\ConnectionStrings.config".
        Dim targetPath As String = path + "\Zenvanex.Website\App_Data\Config\System\ConnectionStrings.config"
        ' The presence of the connection-string file is the test that the chosen folder is a site
        ' root; when the file is missing, no control changes.
        If File.Exists(targetPath) Then

            ' 解析数据库链接字符串
            Txt_ConnStr.Text = parseConnectStr(targetPath)

            ' Output folders end in a backslash, the same form getSelectedPath produces; for
            ' example, root D:\Pod gives a 3GP folder ending in
            ' \Medias\Uploads\streams\_definst_\3GP\ under the server-site subfolder. DgvPath,
            ' DgpPath and DgvUrl are not set here and keep their values.
            Txt_VideoFilePath.Text = path + "\Zenvanex.ServerSite\Uploads\"
            Txt_ImageFilePath.Text = path + "\Zenvanex.ServerSite\Images\"
            Txt_FlvPath.Text = path + "\Zenvanex.ServerSite\Medias\Uploads\streams\_definst_\"
            Txt_3gpPath.Text = path + "\Zenvanex.ServerSite\Medias\Uploads\streams\_definst_\3GP\"
            Txt_MP4Path.Text = path + "\Zenvanex.ServerSite\Medias\Uploads\streams\_definst_\MP4\"

            ' Converter folders are built from the current directory rather than the chosen root,
            ' so they depend on where the program was started.
            Txt_ConvertProviderPath.Text = Environment.CurrentDirectory + "\FFMPEG\"
            Txt_DgvConvertProviderPath.Text = Environment.CurrentDirectory + "\Mencoder\"

        Else
            MessageBox.Show("此目录下并没有相关配置文件，请确认后，并选择正确的站点目录！", "警告", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

#End Region

#Region "单个路径浏览设置"

    ''' <summary>
    ''' 视频路径浏览
    ''' </summary>
    Private Sub btnVideoPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVideoPath.Click
        ' Each browse button hands its own text box to getSelectedPath, which writes the picked
        ' folder straight into it.
        Me.getSelectedPath(Txt_VideoFilePath)
    End Sub

    ''' <summary>
    ''' Shared by every browse button: it lets the user pick a folder and writes it into the given
    ''' text box with a trailing backslash, so C:\Data becomes C:\Data\ while a drive root such as
    ''' D:\ already ends in one and is kept. Cancelling leaves the text box unchanged.
    ''' </summary>
    Private Sub getSelectedPath(ByRef txt As TextBox)
        ' The dialog is shared with btnSetAll_Click; this description is left in place after the
        ' dialog closes, so each caller sets its own before showing the dialog.
        folderDialog.Description = "请选择要存放的目录"
        If Windows.Forms.DialogResult.OK = folderDialog.ShowDialog() Then
            If Not folderDialog.SelectedPath.EndsWith("\") Then
                txt.Text = folderDialog.SelectedPath + "\"
            Else
                txt.Text = folderDialog.SelectedPath
            End If
        End If
    End Sub

    ''' <summary>
    ''' FLV / 3GP 转换器路径
    ''' </summary>
    Private Sub btnFlvConvertPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFlvConvertPath.Click
        ' The converter folder gets the same trailing-backslash form as the output folders.
        Me.getSelectedPath(Txt_ConvertProviderPath)
    End Sub

    ''' <summary>
    ''' MP4 视频输出路径
    ''' </summary>
    Private Sub btnMp4Path_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMp4Path.Click
        Me.getSelectedPath(Txt_MP4Path)
    End Sub

    ''' <summary>
    ''' FLV 视频输出路径
    ''' </summary>
    Private Sub btnFlvPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFlvPath.Click
        Me.getSelectedPath(Txt_FlvPath)
    End Sub

    ''' <summary>
    ''' 视频截图输出路径
    ''' </summary>
    Private Sub btnVideoJpg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVideoJpg.Click
        Me.getSelectedPath(Txt_ImageFilePath)
    End Sub

    ''' <summary>
    ''' Dgv 转换器路径
    ''' </summary>
    Private Sub btnDgvPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDgvPath.Click
        Me.getSelectedPath(Txt_DgvConvertProviderPath)
    End Sub

    ''' <summary>
    ''' 3GP 视频输出路径
    ''' </summary>
    Private Sub btn3GpPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn3GpPath.Click
        Me.getSelectedPath(Txt_3gpPath)
    End Sub
#End Region

    ''' <summary>
    ''' Shows in a message box the string that ServiceManager.ServiceStatusFun returns for the named
    ''' service on the local machine; neither the file nor the controls change.
    ''' </summary>
    Private Sub btnService_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnService.Click

        Dim sc = New ServiceManager()
        MsgBox(sc.ServiceStatusFun(Environment.MachineName, "DT_ConvertService_ForB"))

    End Sub
End Class
