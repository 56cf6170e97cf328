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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMain))
        Me.TrayIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.MainToolStrip = New System.Windows.Forms.ToolStrip
        Me.tsbAbout = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.tsbCheckUpdate = New System.Windows.Forms.ToolStripButton
        Me.lblUpdate = New System.Windows.Forms.ToolStripLabel
        Me.fbrwSet = New System.Windows.Forms.FolderBrowserDialog
        Me.bgwCheckUpdate = New System.ComponentModel.BackgroundWorker
        Me.PanelMain = New System.Windows.Forms.Panel
        Me.chkOverwrite = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.SetFolder = New System.Windows.Forms.PictureBox
        Me.txtFolder = New System.Windows.Forms.TextBox
        Me.picURL = New System.Windows.Forms.PictureBox
        Me.lblInput = New System.Windows.Forms.Label
        Me.btnStart = New System.Windows.Forms.Button
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.txtURL = New System.Windows.Forms.TextBox
        Me.btnList = New System.Windows.Forms.Button
        Me.PanelDownload = New System.Windows.Forms.Panel
        Me.lblStatus = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.DownloadProgress = New System.Windows.Forms.ProgressBar
        Me.MainToolStrip.SuspendLayout()
        Me.PanelMain.SuspendLayout()
        CType(Me.SetFolder, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picURL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelDownload.SuspendLayout()
        Me.SuspendLayout()
        '
        'TrayIcon
        '
        Me.TrayIcon.Text = "迅雷漫画下载工具Ⅱ β"
        Me.TrayIcon.Visible = True
        '
        'MainToolStrip
        '
        Me.MainToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.MainToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbAbout, Me.ToolStripSeparator1, Me.tsbCheckUpdate, Me.lblUpdate})
        Me.MainToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.MainToolStrip.Name = "MainToolStrip"
        Me.MainToolStrip.Size = New System.Drawing.Size(384, 26)
        Me.MainToolStrip.TabIndex = 16
        Me.MainToolStrip.Text = "ToolStrip1"
        '
        'tsbAbout
        '
        Me.tsbAbout.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tsbAbout.Image = CType(resources.GetObject("tsbAbout.Image"), System.Drawing.Image)
        Me.tsbAbout.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbAbout.Name = "tsbAbout"
        Me.tsbAbout.Size = New System.Drawing.Size(79, 23)
        Me.tsbAbout.Text = "关于...(&L)"
        Me.tsbAbout.ToolTipText = "关于迅雷漫画下载工具"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 26)
        '
        'tsbCheckUpdate
        '
        Me.tsbCheckUpdate.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tsbCheckUpdate.Image = Global.迅雷漫画下载工具II.My.Resources.Resources.Update
        Me.tsbCheckUpdate.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbCheckUpdate.Name = "tsbCheckUpdate"
        Me.tsbCheckUpdate.Size = New System.Drawing.Size(124, 23)
        Me.tsbCheckUpdate.Text = "检查软件更新(&C)"
        Me.tsbCheckUpdate.ToolTipText = "检查当前是否有此软件的更新"
        '
        'lblUpdate
        '
        Me.lblUpdate.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.lblUpdate.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblUpdate.Name = "lblUpdate"
        Me.lblUpdate.Size = New System.Drawing.Size(122, 23)
        Me.lblUpdate.Text = "正在检查版本更新..."
        '
        'fbrwSet
        '
        Me.fbrwSet.Description = "请选择要保存到的文件夹"
        Me.fbrwSet.RootFolder = System.Environment.SpecialFolder.MyComputer
        Me.fbrwSet.SelectedPath = "C:\"
        '
        'bgwCheckUpdate
        '
        Me.bgwCheckUpdate.WorkerSupportsCancellation = True
        '
        'PanelMain
        '
        Me.PanelMain.Controls.Add(Me.chkOverwrite)
        Me.PanelMain.Controls.Add(Me.Label1)
        Me.PanelMain.Controls.Add(Me.SetFolder)
        Me.PanelMain.Controls.Add(Me.txtFolder)
        Me.PanelMain.Controls.Add(Me.picURL)
        Me.PanelMain.Controls.Add(Me.lblInput)
        Me.PanelMain.Controls.Add(Me.btnStart)
        Me.PanelMain.Controls.Add(Me.PictureBox1)
        Me.PanelMain.Controls.Add(Me.txtURL)
        Me.PanelMain.Controls.Add(Me.btnList)
        Me.PanelMain.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelMain.Location = New System.Drawing.Point(0, 26)
        Me.PanelMain.MaximumSize = New System.Drawing.Size(394, 340)
        Me.PanelMain.Name = "PanelMain"
        Me.PanelMain.Size = New System.Drawing.Size(384, 339)
        Me.PanelMain.TabIndex = 26
        '
        'chkOverwrite
        '
        Me.chkOverwrite.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkOverwrite.AutoSize = True
        Me.chkOverwrite.Location = New System.Drawing.Point(89, 274)
        Me.chkOverwrite.Name = "chkOverwrite"
        Me.chkOverwrite.Size = New System.Drawing.Size(216, 16)
        Me.chkOverwrite.TabIndex = 3
        Me.chkOverwrite.Text = "覆盖已存在的文件(否则跳过此文件)"
        Me.chkOverwrite.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 223)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(377, 12)
        Me.Label1.TabIndex = 36
        Me.Label1.Text = "选择保存路径:(程序会自动建立 路径/漫画名/第X卷 的文件夹结构)↓"
        '
        'SetFolder
        '
        Me.SetFolder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SetFolder.Image = Global.迅雷漫画下载工具II.My.Resources.Resources.OpenFolder
        Me.SetFolder.Location = New System.Drawing.Point(350, 238)
        Me.SetFolder.Name = "SetFolder"
        Me.SetFolder.Size = New System.Drawing.Size(20, 30)
        Me.SetFolder.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.SetFolder.TabIndex = 35
        Me.SetFolder.TabStop = False
        '
        'txtFolder
        '
        Me.txtFolder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFolder.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtFolder.Location = New System.Drawing.Point(21, 244)
        Me.txtFolder.Name = "txtFolder"
        Me.txtFolder.ReadOnly = True
        Me.txtFolder.ShortcutsEnabled = False
        Me.txtFolder.Size = New System.Drawing.Size(315, 21)
        Me.txtFolder.TabIndex = 3
        Me.txtFolder.TabStop = False
        '
        'picURL
        '
        Me.picURL.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picURL.Location = New System.Drawing.Point(352, 166)
        Me.picURL.Name = "picURL"
        Me.picURL.Size = New System.Drawing.Size(20, 30)
        Me.picURL.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picURL.TabIndex = 33
        Me.picURL.TabStop = False
        '
        'lblInput
        '
        Me.lblInput.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblInput.AutoSize = True
        Me.lblInput.Location = New System.Drawing.Point(19, 157)
        Me.lblInput.Name = "lblInput"
        Me.lblInput.Size = New System.Drawing.Size(203, 12)
        Me.lblInput.TabIndex = 32
        Me.lblInput.Text = "请将漫画地址粘贴入下面的文本框:↓"
        '
        'btnStart
        '
        Me.btnStart.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnStart.Enabled = False
        Me.btnStart.Image = Global.迅雷漫画下载工具II.My.Resources.Resources.Start
        Me.btnStart.Location = New System.Drawing.Point(107, 296)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(158, 42)
        Me.btnStart.TabIndex = 4
        Me.btnStart.Text = "单击此处开始下载"
        Me.btnStart.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnStart.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.Image = Global.迅雷漫画下载工具II.My.Resources.Resources.Banner
        Me.PictureBox1.Location = New System.Drawing.Point(27, -1)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(347, 99)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 30
        Me.PictureBox1.TabStop = False
        '
        'txtURL
        '
        Me.txtURL.AllowDrop = True
        Me.txtURL.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtURL.Location = New System.Drawing.Point(21, 172)
        Me.txtURL.Name = "txtURL"
        Me.txtURL.Size = New System.Drawing.Size(315, 21)
        Me.txtURL.TabIndex = 2
        '
        'btnList
        '
        Me.btnList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnList.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnList.Location = New System.Drawing.Point(57, 119)
        Me.btnList.Name = "btnList"
        Me.btnList.Size = New System.Drawing.Size(250, 24)
        Me.btnList.TabIndex = 1
        Me.btnList.Text = "单击这里查看可以下载的漫画列表"
        Me.btnList.UseVisualStyleBackColor = True
        '
        'PanelDownload
        '
        Me.PanelDownload.Controls.Add(Me.lblStatus)
        Me.PanelDownload.Controls.Add(Me.btnCancel)
        Me.PanelDownload.Controls.Add(Me.DownloadProgress)
        Me.PanelDownload.Location = New System.Drawing.Point(0, 371)
        Me.PanelDownload.Name = "PanelDownload"
        Me.PanelDownload.Size = New System.Drawing.Size(394, 350)
        Me.PanelDownload.TabIndex = 27
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(12, 98)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(113, 12)
        Me.lblStatus.TabIndex = 2
        Me.lblStatus.Text = "正在下载,请稍候..."
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Image = Global.迅雷漫画下载工具II.My.Resources.Resources.Wrong
        Me.btnCancel.Location = New System.Drawing.Point(135, 193)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(113, 73)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.TabStop = False
        Me.btnCancel.Text = "取消下载"
        Me.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'DownloadProgress
        '
        Me.DownloadProgress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DownloadProgress.Location = New System.Drawing.Point(12, 141)
        Me.DownloadProgress.Name = "DownloadProgress"
        Me.DownloadProgress.Size = New System.Drawing.Size(370, 26)
        Me.DownloadProgress.Step = 1
        Me.DownloadProgress.TabIndex = 0
        '
        'FormMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(384, 371)
        Me.Controls.Add(Me.PanelDownload)
        Me.Controls.Add(Me.PanelMain)
        Me.Controls.Add(Me.MainToolStrip)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(400, 406)
        Me.MinimumSize = New System.Drawing.Size(400, 406)
        Me.Name = "FormMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "迅雷漫画下载工具II β"
        Me.MainToolStrip.ResumeLayout(False)
        Me.MainToolStrip.PerformLayout()
        Me.PanelMain.ResumeLayout(False)
        Me.PanelMain.PerformLayout()
        CType(Me.SetFolder, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picURL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelDownload.ResumeLayout(False)
        Me.PanelDownload.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TrayIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents MainToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbAbout As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbCheckUpdate As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblUpdate As System.Windows.Forms.ToolStripLabel
    Friend WithEvents fbrwSet As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents bgwCheckUpdate As System.ComponentModel.BackgroundWorker
    Friend WithEvents PanelMain As System.Windows.Forms.Panel
    Friend WithEvents chkOverwrite As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents SetFolder As System.Windows.Forms.PictureBox
    Friend WithEvents txtFolder As System.Windows.Forms.TextBox
    Friend WithEvents picURL As System.Windows.Forms.PictureBox
    Friend WithEvents lblInput As System.Windows.Forms.Label
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents txtURL As System.Windows.Forms.TextBox
    Friend WithEvents btnList As System.Windows.Forms.Button
    Friend WithEvents PanelDownload As System.Windows.Forms.Panel
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents DownloadProgress As System.Windows.Forms.ProgressBar

End Class
