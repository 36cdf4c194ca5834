<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormMain
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMain))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblLogo = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Chk_IsToMP4 = New System.Windows.Forms.CheckBox
        Me.Txt_HD_3gpMeidaInfo = New System.Windows.Forms.TextBox
        Me.Txt_HD_FlvMeidaInfo = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Chk_IsToDGV = New System.Windows.Forms.CheckBox
        Me.Chk_IsTo3GP = New System.Windows.Forms.CheckBox
        Me.Txt_3gpMeidaInfo = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.Txt_FlvMeidaInfo = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.Txt_ImageCount = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.btnConnStr = New System.Windows.Forms.Button
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.btnSetAll = New System.Windows.Forms.Button
        Me.btnDgvPath = New System.Windows.Forms.Button
        Me.btnFlvConvertPath = New System.Windows.Forms.Button
        Me.btnMp4Path = New System.Windows.Forms.Button
        Me.btn3GpPath = New System.Windows.Forms.Button
        Me.btnFlvPath = New System.Windows.Forms.Button
        Me.btnVideoJpg = New System.Windows.Forms.Button
        Me.btnVideoPath = New System.Windows.Forms.Button
        Me.Txt_MP4Path = New System.Windows.Forms.TextBox
        Me.Label19 = New System.Windows.Forms.Label
        Me.Txt_DgvConvertProviderPath = New System.Windows.Forms.TextBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.Txt_ConvertProviderPath = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.Txt_MaxThread = New System.Windows.Forms.TextBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.Txt_DgvUrl = New System.Windows.Forms.TextBox
        Me.Txt_DgpPath = New System.Windows.Forms.TextBox
        Me.Txt_DgvPath = New System.Windows.Forms.TextBox
        Me.Txt_3gpPath = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Txt_FlvPath = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Txt_ImageFilePath = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Txt_VideoFilePath = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Txt_ConnStr = New System.Windows.Forms.TextBox
        Me.Chk_IsDebug = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Txt_TimerInterval = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.btnService = New System.Windows.Forms.Button
        Me.Label18 = New System.Windows.Forms.Label
        Me.Btn_Save = New System.Windows.Forms.Button
        Me.Btn_Reload = New System.Windows.Forms.Button
        Me.folderDialog = New System.Windows.Forms.FolderBrowserDialog
        Me.fileDialog = New System.Windows.Forms.OpenFileDialog
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lblLogo)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(846, 72)
        Me.Panel1.TabIndex = 1
        '
        'lblLogo
        '
        Me.lblLogo.Image = My.Resources.Resources.logo
        Me.lblLogo.Location = New System.Drawing.Point(3, 0)
        Me.lblLogo.Name = "lblLogo"
        Me.lblLogo.Size = New System.Drawing.Size(260, 74)
        Me.lblLogo.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.GroupBox2)
        Me.Panel2.Controls.Add(Me.GroupBox1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 72)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(846, 478)
        Me.Panel2.TabIndex = 2
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Chk_IsToMP4)
        Me.GroupBox2.Controls.Add(Me.Txt_HD_3gpMeidaInfo)
        Me.GroupBox2.Controls.Add(Me.Txt_HD_FlvMeidaInfo)
        Me.GroupBox2.Controls.Add(Me.Label14)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.Chk_IsToDGV)
        Me.GroupBox2.Controls.Add(Me.Chk_IsTo3GP)
        Me.GroupBox2.Controls.Add(Me.Txt_3gpMeidaInfo)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.Txt_FlvMeidaInfo)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.Txt_ImageCount)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 314)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(839, 158)
        Me.GroupBox2.TabIndex = 22
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "视频转换参数配置"
        '
        'Chk_IsToMP4
        '
        Me.Chk_IsToMP4.AutoSize = True
        Me.Chk_IsToMP4.Location = New System.Drawing.Point(693, 44)
        Me.Chk_IsToMP4.Name = "Chk_IsToMP4"
        Me.Chk_IsToMP4.Size = New System.Drawing.Size(132, 18)
        Me.Chk_IsToMP4.TabIndex = 48
        Me.Chk_IsToMP4.Text = "是否开启 MP4 转换"
        Me.Chk_IsToMP4.UseVisualStyleBackColor = True
        '
        'Txt_HD_3gpMeidaInfo
        '
        Me.Txt_HD_3gpMeidaInfo.Location = New System.Drawing.Point(164, 124)
        Me.Txt_HD_3gpMeidaInfo.Name = "Txt_HD_3gpMeidaInfo"
        Me.Txt_HD_3gpMeidaInfo.Size = New System.Drawing.Size(502, 22)
        Me.Txt_HD_3gpMeidaInfo.TabIndex = 47
        '
        'Txt_HD_FlvMeidaInfo
        '
        Me.Txt_HD_FlvMeidaInfo.Location = New System.Drawing.Point(164, 96)
        Me.Txt_HD_FlvMeidaInfo.Name = "Txt_HD_FlvMeidaInfo"
        Me.Txt_HD_FlvMeidaInfo.Size = New System.Drawing.Size(502, 22)
        Me.Txt_HD_FlvMeidaInfo.TabIndex = 46
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(37, 128)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(124, 14)
        Me.Label14.TabIndex = 45
        Me.Label14.Text = "高清 3GP 编码配置："
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(40, 100)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(121, 14)
        Me.Label13.TabIndex = 44
        Me.Label13.Text = "高清 FLV 编码配置："
        '
        'Chk_IsToDGV
        '
        Me.Chk_IsToDGV.AutoSize = True
        Me.Chk_IsToDGV.Location = New System.Drawing.Point(696, 126)
        Me.Chk_IsToDGV.Name = "Chk_IsToDGV"
        Me.Chk_IsToDGV.Size = New System.Drawing.Size(132, 18)
        Me.Chk_IsToDGV.TabIndex = 43
        Me.Chk_IsToDGV.Text = "是否开启 DGV 转换"
        Me.Chk_IsToDGV.UseVisualStyleBackColor = True
        Me.Chk_IsToDGV.Visible = False
        '
        'Chk_IsTo3GP
        '
        Me.Chk_IsTo3GP.AutoSize = True
        Me.Chk_IsTo3GP.Location = New System.Drawing.Point(694, 14)
        Me.Chk_IsTo3GP.Name = "Chk_IsTo3GP"
        Me.Chk_IsTo3GP.Size = New System.Drawing.Size(131, 18)
        Me.Chk_IsTo3GP.TabIndex = 42
        Me.Chk_IsTo3GP.Text = "是否开启 3GP 转换"
        Me.Chk_IsTo3GP.UseVisualStyleBackColor = True
        '
        'Txt_3gpMeidaInfo
        '
        Me.Txt_3gpMeidaInfo.Location = New System.Drawing.Point(164, 68)
        Me.Txt_3gpMeidaInfo.Name = "Txt_3gpMeidaInfo"
        Me.Txt_3gpMeidaInfo.Size = New System.Drawing.Size(502, 22)
        Me.Txt_3gpMeidaInfo.TabIndex = 41
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(37, 72)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(124, 14)
        Me.Label12.TabIndex = 40
        Me.Label12.Text = "标准 3GP 编码配置："
        '
        'Txt_FlvMeidaInfo
        '
        Me.Txt_FlvMeidaInfo.Location = New System.Drawing.Point(164, 40)
        Me.Txt_FlvMeidaInfo.Name = "Txt_FlvMeidaInfo"
        Me.Txt_FlvMeidaInfo.Size = New System.Drawing.Size(502, 22)
        Me.Txt_FlvMeidaInfo.TabIndex = 39
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(40, 44)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(121, 14)
        Me.Label11.TabIndex = 38
        Me.Label11.Text = "标准 FLV 编码配置："
        '
        'Txt_ImageCount
        '
        Me.Txt_ImageCount.Location = New System.Drawing.Point(164, 14)
        Me.Txt_ImageCount.Name = "Txt_ImageCount"
        Me.Txt_ImageCount.Size = New System.Drawing.Size(100, 22)
        Me.Txt_ImageCount.TabIndex = 37
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(10, 18)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(151, 14)
        Me.Label10.TabIndex = 36
        Me.Label10.Text = "视频自动截图数量（张）："
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnConnStr)
        Me.GroupBox1.Controls.Add(Me.GroupBox3)
        Me.GroupBox1.Controls.Add(Me.btnDgvPath)
        Me.GroupBox1.Controls.Add(Me.btnFlvConvertPath)
        Me.GroupBox1.Controls.Add(Me.btnMp4Path)
        Me.GroupBox1.Controls.Add(Me.btn3GpPath)
        Me.GroupBox1.Controls.Add(Me.btnFlvPath)
        Me.GroupBox1.Controls.Add(Me.btnVideoJpg)
        Me.GroupBox1.Controls.Add(Me.btnVideoPath)
        Me.GroupBox1.Controls.Add(Me.Txt_MP4Path)
        Me.GroupBox1.Controls.Add(Me.Label19)
        Me.GroupBox1.Controls.Add(Me.Txt_DgvConvertProviderPath)
        Me.GroupBox1.Controls.Add(Me.Label17)
        Me.GroupBox1.Controls.Add(Me.Txt_ConvertProviderPath)
        Me.GroupBox1.Controls.Add(Me.Label16)
        Me.GroupBox1.Controls.Add(Me.Txt_MaxThread)
        Me.GroupBox1.Controls.Add(Me.Label15)
        Me.GroupBox1.Controls.Add(Me.Txt_DgvUrl)
        Me.GroupBox1.Controls.Add(Me.Txt_DgpPath)
        Me.GroupBox1.Controls.Add(Me.Txt_DgvPath)
        Me.GroupBox1.Controls.Add(Me.Txt_3gpPath)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Txt_FlvPath)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Txt_ImageFilePath)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Txt_VideoFilePath)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Txt_ConnStr)
        Me.GroupBox1.Controls.Add(Me.Chk_IsDebug)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Txt_TimerInterval)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(839, 305)
        Me.GroupBox1.TabIndex = 21
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = " 视频转换服务基本配置"
        '
        'btnConnStr
        '
        Me.btnConnStr.Location = New System.Drawing.Point(597, 91)
        Me.btnConnStr.Name = "btnConnStr"
        Me.btnConnStr.Size = New System.Drawing.Size(70, 25)
        Me.btnConnStr.TabIndex = 49
        Me.btnConnStr.Text = "设置"
        Me.btnConnStr.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label20)
        Me.GroupBox3.Controls.Add(Me.btnSetAll)
        Me.GroupBox3.Location = New System.Drawing.Point(22, 50)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(649, 40)
        Me.GroupBox3.TabIndex = 48
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "快捷设置"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.ForeColor = System.Drawing.Color.Red
        Me.Label20.Location = New System.Drawing.Point(6, 18)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(319, 14)
        Me.Label20.TabIndex = 0
        Me.Label20.Text = "一键快捷设置，根据播客站点的根目录，快捷设置以下内容"
        '
        'btnSetAll
        '
        Me.btnSetAll.Location = New System.Drawing.Point(576, 12)
        Me.btnSetAll.Name = "btnSetAll"
        Me.btnSetAll.Size = New System.Drawing.Size(70, 25)
        Me.btnSetAll.TabIndex = 47
        Me.btnSetAll.Text = "一键设置"
        Me.btnSetAll.UseVisualStyleBackColor = True
        '
        'btnDgvPath
        '
        Me.btnDgvPath.Location = New System.Drawing.Point(1262, 274)
        Me.btnDgvPath.Name = "btnDgvPath"
        Me.btnDgvPath.Size = New System.Drawing.Size(70, 25)
        Me.btnDgvPath.TabIndex = 47
        Me.btnDgvPath.Text = "浏览..."
        Me.btnDgvPath.UseVisualStyleBackColor = True
        '
        'btnFlvConvertPath
        '
        Me.btnFlvConvertPath.Location = New System.Drawing.Point(597, 276)
        Me.btnFlvConvertPath.Name = "btnFlvConvertPath"
        Me.btnFlvConvertPath.Size = New System.Drawing.Size(70, 25)
        Me.btnFlvConvertPath.TabIndex = 47
        Me.btnFlvConvertPath.Text = "浏览..."
        Me.btnFlvConvertPath.UseVisualStyleBackColor = True
        '
        'btnMp4Path
        '
        Me.btnMp4Path.Location = New System.Drawing.Point(597, 245)
        Me.btnMp4Path.Name = "btnMp4Path"
        Me.btnMp4Path.Size = New System.Drawing.Size(70, 25)
        Me.btnMp4Path.TabIndex = 47
        Me.btnMp4Path.Text = "浏览..."
        Me.btnMp4Path.UseVisualStyleBackColor = True
        '
        'btn3GpPath
        '
        Me.btn3GpPath.Location = New System.Drawing.Point(597, 183)
        Me.btn3GpPath.Name = "btn3GpPath"
        Me.btn3GpPath.Size = New System.Drawing.Size(70, 25)
        Me.btn3GpPath.TabIndex = 47
        Me.btn3GpPath.Text = "浏览..."
        Me.btn3GpPath.UseVisualStyleBackColor = True
        '
        'btnFlvPath
        '
        Me.btnFlvPath.Location = New System.Drawing.Point(597, 214)
        Me.btnFlvPath.Name = "btnFlvPath"
        Me.btnFlvPath.Size = New System.Drawing.Size(70, 25)
        Me.btnFlvPath.TabIndex = 47
        Me.btnFlvPath.Text = "浏览..."
        Me.btnFlvPath.UseVisualStyleBackColor = True
        '
        'btnVideoJpg
        '
        Me.btnVideoJpg.Location = New System.Drawing.Point(597, 152)
        Me.btnVideoJpg.Name = "btnVideoJpg"
        Me.btnVideoJpg.Size = New System.Drawing.Size(70, 25)
        Me.btnVideoJpg.TabIndex = 47
        Me.btnVideoJpg.Text = "浏览..."
        Me.btnVideoJpg.UseVisualStyleBackColor = True
        '
        'btnVideoPath
        '
        Me.btnVideoPath.Location = New System.Drawing.Point(597, 120)
        Me.btnVideoPath.Name = "btnVideoPath"
        Me.btnVideoPath.Size = New System.Drawing.Size(70, 25)
        Me.btnVideoPath.TabIndex = 47
        Me.btnVideoPath.Text = "浏览..."
        Me.btnVideoPath.UseVisualStyleBackColor = True
        '
        'Txt_MP4Path
        '
        Me.Txt_MP4Path.Location = New System.Drawing.Point(165, 247)
        Me.Txt_MP4Path.Name = "Txt_MP4Path"
        Me.Txt_MP4Path.ReadOnly = True
        Me.Txt_MP4Path.Size = New System.Drawing.Size(426, 22)
        Me.Txt_MP4Path.TabIndex = 46
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(20, 250)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(141, 14)
        Me.Label19.TabIndex = 45
        Me.Label19.Text = "MP4格式视频输出路径："
        '
        'Txt_DgvConvertProviderPath
        '
        Me.Txt_DgvConvertProviderPath.Location = New System.Drawing.Point(795, 278)
        Me.Txt_DgvConvertProviderPath.Name = "Txt_DgvConvertProviderPath"
        Me.Txt_DgvConvertProviderPath.Size = New System.Drawing.Size(426, 22)
        Me.Txt_DgvConvertProviderPath.TabIndex = 44
        Me.Txt_DgvConvertProviderPath.Visible = False
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(683, 281)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(109, 14)
        Me.Label17.TabIndex = 43
        Me.Label17.Text = "DGV 转换器路径："
        Me.Label17.Visible = False
        '
        'Txt_ConvertProviderPath
        '
        Me.Txt_ConvertProviderPath.Location = New System.Drawing.Point(165, 278)
        Me.Txt_ConvertProviderPath.Name = "Txt_ConvertProviderPath"
        Me.Txt_ConvertProviderPath.ReadOnly = True
        Me.Txt_ConvertProviderPath.Size = New System.Drawing.Size(426, 22)
        Me.Txt_ConvertProviderPath.TabIndex = 43
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(18, 281)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(143, 14)
        Me.Label16.TabIndex = 42
        Me.Label16.Text = "FLV / 3GP 转换器路径："
        '
        'Txt_MaxThread
        '
        Me.Txt_MaxThread.Location = New System.Drawing.Point(491, 21)
        Me.Txt_MaxThread.Name = "Txt_MaxThread"
        Me.Txt_MaxThread.Size = New System.Drawing.Size(100, 22)
        Me.Txt_MaxThread.TabIndex = 41
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(349, 25)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(139, 14)
        Me.Label15.TabIndex = 40
        Me.Label15.Text = "最大转换线程数（个）："
        '
        'Txt_DgvUrl
        '
        Me.Txt_DgvUrl.Location = New System.Drawing.Point(831, 228)
        Me.Txt_DgvUrl.Name = "Txt_DgvUrl"
        Me.Txt_DgvUrl.Size = New System.Drawing.Size(502, 22)
        Me.Txt_DgvUrl.TabIndex = 39
        Me.Txt_DgvUrl.Visible = False
        '
        'Txt_DgpPath
        '
        Me.Txt_DgpPath.Location = New System.Drawing.Point(831, 202)
        Me.Txt_DgpPath.Name = "Txt_DgpPath"
        Me.Txt_DgpPath.Size = New System.Drawing.Size(502, 22)
        Me.Txt_DgpPath.TabIndex = 38
        Me.Txt_DgpPath.Visible = False
        '
        'Txt_DgvPath
        '
        Me.Txt_DgvPath.Location = New System.Drawing.Point(831, 176)
        Me.Txt_DgvPath.Name = "Txt_DgvPath"
        Me.Txt_DgvPath.Size = New System.Drawing.Size(502, 22)
        Me.Txt_DgvPath.TabIndex = 37
        Me.Txt_DgvPath.Visible = False
        '
        'Txt_3gpPath
        '
        Me.Txt_3gpPath.Location = New System.Drawing.Point(165, 185)
        Me.Txt_3gpPath.Name = "Txt_3gpPath"
        Me.Txt_3gpPath.ReadOnly = True
        Me.Txt_3gpPath.Size = New System.Drawing.Size(426, 22)
        Me.Txt_3gpPath.TabIndex = 36
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(671, 232)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(157, 14)
        Me.Label9.TabIndex = 35
        Me.Label9.Text = "DGV 视频的网络访问路径："
        Me.Label9.Visible = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(683, 206)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(145, 14)
        Me.Label8.TabIndex = 34
        Me.Label8.Text = "DGP 视频种子输出路径："
        Me.Label8.Visible = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(683, 180)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(145, 14)
        Me.Label7.TabIndex = 33
        Me.Label7.Text = "DGV 格式视频输出路径："
        Me.Label7.Visible = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(17, 188)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(144, 14)
        Me.Label6.TabIndex = 32
        Me.Label6.Text = "3GP 格式视频输出路径："
        '
        'Txt_FlvPath
        '
        Me.Txt_FlvPath.Location = New System.Drawing.Point(165, 216)
        Me.Txt_FlvPath.Name = "Txt_FlvPath"
        Me.Txt_FlvPath.ReadOnly = True
        Me.Txt_FlvPath.Size = New System.Drawing.Size(426, 22)
        Me.Txt_FlvPath.TabIndex = 31
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(20, 219)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(141, 14)
        Me.Label5.TabIndex = 30
        Me.Label5.Text = "FLV 格式视频输出路径："
        '
        'Txt_ImageFilePath
        '
        Me.Txt_ImageFilePath.Location = New System.Drawing.Point(165, 154)
        Me.Txt_ImageFilePath.Name = "Txt_ImageFilePath"
        Me.Txt_ImageFilePath.ReadOnly = True
        Me.Txt_ImageFilePath.Size = New System.Drawing.Size(426, 22)
        Me.Txt_ImageFilePath.TabIndex = 29
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(46, 157)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(115, 14)
        Me.Label4.TabIndex = 28
        Me.Label4.Text = "视频截图存放路径："
        '
        'Txt_VideoFilePath
        '
        Me.Txt_VideoFilePath.Location = New System.Drawing.Point(165, 123)
        Me.Txt_VideoFilePath.Name = "Txt_VideoFilePath"
        Me.Txt_VideoFilePath.ReadOnly = True
        Me.Txt_VideoFilePath.Size = New System.Drawing.Size(426, 22)
        Me.Txt_VideoFilePath.TabIndex = 27
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(34, 126)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(127, 14)
        Me.Label3.TabIndex = 26
        Me.Label3.Text = "上传的视频文件路径："
        '
        'Txt_ConnStr
        '
        Me.Txt_ConnStr.Location = New System.Drawing.Point(165, 92)
        Me.Txt_ConnStr.Name = "Txt_ConnStr"
        Me.Txt_ConnStr.ReadOnly = True
        Me.Txt_ConnStr.Size = New System.Drawing.Size(426, 22)
        Me.Txt_ConnStr.TabIndex = 25
        '
        'Chk_IsDebug
        '
        Me.Chk_IsDebug.AutoSize = True
        Me.Chk_IsDebug.Location = New System.Drawing.Point(694, 24)
        Me.Chk_IsDebug.Name = "Chk_IsDebug"
        Me.Chk_IsDebug.Size = New System.Drawing.Size(122, 18)
        Me.Chk_IsDebug.TabIndex = 24
        Me.Chk_IsDebug.Text = "是否开启调试模式"
        Me.Chk_IsDebug.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(46, 95)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(115, 14)
        Me.Label2.TabIndex = 23
        Me.Label2.Text = "数据库链接字符串："
        '
        'Txt_TimerInterval
        '
        Me.Txt_TimerInterval.Location = New System.Drawing.Point(164, 22)
        Me.Txt_TimerInterval.Name = "Txt_TimerInterval"
        Me.Txt_TimerInterval.Size = New System.Drawing.Size(100, 22)
        Me.Txt_TimerInterval.TabIndex = 22
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(22, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(139, 14)
        Me.Label1.TabIndex = 21
        Me.Label1.Text = "服务器轮询时间（秒）："
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.btnService)
        Me.Panel3.Controls.Add(Me.Label18)
        Me.Panel3.Controls.Add(Me.Btn_Save)
        Me.Panel3.Controls.Add(Me.Btn_Reload)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel3.Location = New System.Drawing.Point(0, 550)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(846, 92)
        Me.Panel3.TabIndex = 3
        '
        'btnService
        '
        Me.btnService.Location = New System.Drawing.Point(713, 37)
        Me.btnService.Name = "btnService"
        Me.btnService.Size = New System.Drawing.Size(130, 43)
        Me.btnService.TabIndex = 3
        Me.btnService.Text = "启动服务（重启）"
        Me.btnService.UseVisualStyleBackColor = True
        Me.btnService.Visible = False
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.Color.Red
        Me.Label18.Location = New System.Drawing.Point(263, 61)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(319, 14)
        Me.Label18.TabIndex = 2
        Me.Label18.Text = "注意：修改配置文件后，必须重启转换服务才会生效！"
        '
        'Btn_Save
        '
        Me.Btn_Save.ForeColor = System.Drawing.Color.Blue
        Me.Btn_Save.Location = New System.Drawing.Point(380, 9)
        Me.Btn_Save.Name = "Btn_Save"
        Me.Btn_Save.Size = New System.Drawing.Size(257, 43)
        Me.Btn_Save.TabIndex = 1
        Me.Btn_Save.Text = "保存配置文件修改"
        Me.Btn_Save.UseVisualStyleBackColor = True
        '
        'Btn_Reload
        '
        Me.Btn_Reload.ForeColor = System.Drawing.Color.Green
        Me.Btn_Reload.Location = New System.Drawing.Point(98, 9)
        Me.Btn_Reload.Name = "Btn_Reload"
        Me.Btn_Reload.Size = New System.Drawing.Size(257, 43)
        Me.Btn_Reload.TabIndex = 0
        Me.Btn_Reload.Text = "重新加载配置文件"
        Me.Btn_Reload.UseVisualStyleBackColor = True
        '
        'folderDialog
        '
        Me.folderDialog.Description = "请选择站点的根目录"
        '
        'fileDialog
        '
        Me.fileDialog.FileName = "OpenFileDialog1"
        '
        'FormMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(846, 642)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(862, 680)
        Me.MinimumSize = New System.Drawing.Size(862, 680)
        Me.Name = "FormMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "DTPodV5.1 鼎太播客视频转换服务配置器"
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Txt_DgvUrl As System.Windows.Forms.TextBox
    Friend WithEvents Txt_DgpPath As System.Windows.Forms.TextBox
    Friend WithEvents Txt_DgvPath As System.Windows.Forms.TextBox
    Friend WithEvents Txt_3gpPath As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Txt_FlvPath As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Txt_ImageFilePath As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Txt_VideoFilePath As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Txt_ConnStr As System.Windows.Forms.TextBox
    Friend WithEvents Chk_IsDebug As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Txt_TimerInterval As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Txt_ImageCount As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Txt_FlvMeidaInfo As System.Windows.Forms.TextBox
    Friend WithEvents Txt_3gpMeidaInfo As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Chk_IsTo3GP As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_IsToDGV As System.Windows.Forms.CheckBox
    Friend WithEvents Txt_HD_3gpMeidaInfo As System.Windows.Forms.TextBox
    Friend WithEvents Txt_HD_FlvMeidaInfo As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Btn_Save As System.Windows.Forms.Button
    Friend WithEvents Btn_Reload As System.Windows.Forms.Button
    Friend WithEvents Txt_MaxThread As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Txt_DgvConvertProviderPath As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Txt_ConvertProviderPath As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Chk_IsToMP4 As System.Windows.Forms.CheckBox
    Friend WithEvents Txt_MP4Path As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents folderDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents lblLogo As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents btnSetAll As System.Windows.Forms.Button
    Friend WithEvents btnFlvConvertPath As System.Windows.Forms.Button
    Friend WithEvents btnMp4Path As System.Windows.Forms.Button
    Friend WithEvents btnFlvPath As System.Windows.Forms.Button
    Friend WithEvents btnVideoJpg As System.Windows.Forms.Button
    Friend WithEvents btnVideoPath As System.Windows.Forms.Button
    Friend WithEvents btnDgvPath As System.Windows.Forms.Button
    Friend WithEvents fileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btn3GpPath As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents btnConnStr As System.Windows.Forms.Button
    Friend WithEvents btnService As System.Windows.Forms.Button

End Class
