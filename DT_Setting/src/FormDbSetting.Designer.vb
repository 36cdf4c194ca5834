<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormDbSetting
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormDbSetting))
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnReset = New System.Windows.Forms.Button()
        Me.Txt_PassWord = New System.Windows.Forms.TextBox()
        Me.Txt_DbName = New System.Windows.Forms.TextBox()
        Me.lblPassWord = New System.Windows.Forms.Label()
        Me.lblDbName = New System.Windows.Forms.Label()
        Me.Txt_UserName = New System.Windows.Forms.TextBox()
        Me.lblUserName = New System.Windows.Forms.Label()
        Me.Txt_Server = New System.Windows.Forms.TextBox()
        Me.lblServer = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(168, 149)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(77, 23)
        Me.btnSave.TabIndex = 4
        Me.btnSave.Text = "测试并保存"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnReset
        '
        Me.btnReset.Location = New System.Drawing.Point(105, 149)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(57, 23)
        Me.btnReset.TabIndex = 5
        Me.btnReset.Text = "重置"
        Me.btnReset.UseVisualStyleBackColor = True
        '
        'Txt_PassWord
        '
        Me.Txt_PassWord.Location = New System.Drawing.Point(95, 112)
        Me.Txt_PassWord.Name = "Txt_PassWord"
        Me.Txt_PassWord.Size = New System.Drawing.Size(150, 21)
        Me.Txt_PassWord.TabIndex = 3
        '
        'Txt_DbName
        '
        Me.Txt_DbName.Location = New System.Drawing.Point(95, 58)
        Me.Txt_DbName.Name = "Txt_DbName"
        Me.Txt_DbName.Size = New System.Drawing.Size(150, 21)
        Me.Txt_DbName.TabIndex = 1
        '
        'lblPassWord
        '
        Me.lblPassWord.AutoSize = True
        Me.lblPassWord.Location = New System.Drawing.Point(24, 115)
        Me.lblPassWord.Name = "lblPassWord"
        Me.lblPassWord.Size = New System.Drawing.Size(65, 12)
        Me.lblPassWord.TabIndex = 6
        Me.lblPassWord.Text = "用户密码："
        '
        'lblDbName
        '
        Me.lblDbName.AutoSize = True
        Me.lblDbName.Location = New System.Drawing.Point(24, 61)
        Me.lblDbName.Name = "lblDbName"
        Me.lblDbName.Size = New System.Drawing.Size(65, 12)
        Me.lblDbName.TabIndex = 4
        Me.lblDbName.Text = "数据库名："
        '
        'Txt_UserName
        '
        Me.Txt_UserName.Location = New System.Drawing.Point(95, 85)
        Me.Txt_UserName.Name = "Txt_UserName"
        Me.Txt_UserName.Size = New System.Drawing.Size(150, 21)
        Me.Txt_UserName.TabIndex = 2
        '
        'lblUserName
        '
        Me.lblUserName.AutoSize = True
        Me.lblUserName.Location = New System.Drawing.Point(36, 88)
        Me.lblUserName.Name = "lblUserName"
        Me.lblUserName.Size = New System.Drawing.Size(53, 12)
        Me.lblUserName.TabIndex = 5
        Me.lblUserName.Text = "用户名："
        '
        'Txt_Server
        '
        Me.Txt_Server.Location = New System.Drawing.Point(95, 31)
        Me.Txt_Server.Name = "Txt_Server"
        Me.Txt_Server.Size = New System.Drawing.Size(150, 21)
        Me.Txt_Server.TabIndex = 0
        '
        'lblServer
        '
        Me.lblServer.AutoSize = True
        Me.lblServer.Location = New System.Drawing.Point(24, 34)
        Me.lblServer.Name = "lblServer"
        Me.lblServer.Size = New System.Drawing.Size(65, 12)
        Me.lblServer.TabIndex = 3
        Me.lblServer.Text = "服务器IP："
        '
        'FormDbSetting
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(274, 207)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnReset)
        Me.Controls.Add(Me.Txt_PassWord)
        Me.Controls.Add(Me.Txt_DbName)
        Me.Controls.Add(Me.lblPassWord)
        Me.Controls.Add(Me.lblDbName)
        Me.Controls.Add(Me.Txt_UserName)
        Me.Controls.Add(Me.lblUserName)
        Me.Controls.Add(Me.Txt_Server)
        Me.Controls.Add(Me.lblServer)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FormDbSetting"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "数据库连接设置"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnReset As System.Windows.Forms.Button
    Friend WithEvents Txt_PassWord As System.Windows.Forms.TextBox
    Friend WithEvents Txt_DbName As System.Windows.Forms.TextBox
    Friend WithEvents lblPassWord As System.Windows.Forms.Label
    Friend WithEvents lblDbName As System.Windows.Forms.Label
    Friend WithEvents Txt_UserName As System.Windows.Forms.TextBox
    Friend WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents Txt_Server As System.Windows.Forms.TextBox
    Friend WithEvents lblServer As System.Windows.Forms.Label

End Class
