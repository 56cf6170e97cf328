''' <summary>
''' Drives a single-window downloader: it keeps the save folder and overwrite choice in settings,
''' checks the typed URL through DownXunlei.CheckURL, and on start slides the main panel away and
''' hands URL, folder and overwrite flag to a DownXunlei instance. Progress, status text and
''' completion come back through three TipDelegate instances that update the progress bar, status
''' label and tray tooltip. A BackgroundWorker fetches an update notice at load and stores its
''' outcome in updateState, which the update toolbar button reads later. The started flag ties tray
''' hiding to a running download, and btnCancel's caption doubles as the marker that a download has
''' finished.
''' </summary>
Public Class FormMain
#Region "窗体设置"
    Private Sub FormMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' OS versions starting with 6 or 7 skip the fade. On others the form is repainted first,
        ' then opacity steps down from 0.99 by 0.01 in a tight loop on the UI thread, about 100
        ' steps. Settings are saved in every case.
        If My.Computer.Info.OSVersion.StartsWith("6") OrElse My.Computer.Info.OSVersion.StartsWith("7") Then

        Else
            My.Application.DoEvents()
            Me.Refresh()
            My.Application.DoEvents()
            Dim opacityValue As Double = 0.99
            While opacityValue >= 0
                Me.Opacity = opacityValue
                opacityValue = opacityValue - 0.01
            End While
        End If
        My.Settings.Save()
    End Sub

    Private Sub FormMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = My.Resources.Ico
        TrayIcon.Icon = My.Resources.Ico
        chkOverwrite.Checked = My.Settings.OverWrite
        txtFolder.Text = AppSettings.SavePath
        ' The slide animation in btnStart_Click starts from this height of 338, and
        ' btnCancel_Click grows the panel back.
        Me.PanelMain.Size = New Size(394, 338)
        'Mono 改变 PictureBox 的边框时会重建其窗口，单击随之丢失，故在 Mono 下不用边框效果
        If Type.GetType("Mono.Runtime") IsNot Nothing Then
            RemoveHandler SetFolder.MouseDown, AddressOf SetFolder_MouseDown
            RemoveHandler SetFolder.MouseEnter, AddressOf SetFolder_MouseEnter
            RemoveHandler SetFolder.MouseLeave, AddressOf SetFolder_MouseLeave
        End If
        ' Same version test as on closing; otherwise the form is shown at opacity 0 and raised in
        ' 0.01 steps to 1, so the fade finishes before Load returns.
        If My.Computer.Info.OSVersion.StartsWith("6") OrElse My.Computer.Info.OSVersion.StartsWith("7") Then

        Else
            Me.Opacity = 0
            Me.Show()
            My.Application.DoEvents()
            Me.Refresh()
            My.Application.DoEvents()
            Dim opacityValue As Double = 0.01
            While opacityValue <= 1
                Me.Opacity = opacityValue
                opacityValue = opacityValue + 0.01
            End While
            Me.Refresh()
        End If
        ' The check starts on every load; its outcome reaches the UI only through
        ' RunWorkerCompleted and updateState.
        bgwCheckUpdate.RunWorkerAsync()
    End Sub

    Private Sub SetFolder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SetFolder.Click
        fbrwSet.SelectedPath = AppSettings.SavePath
        fbrwSet.ShowDialog()
        Dim Folder As String = AppSettings.SavePath
        ' An empty SelectedPath, meaning nothing was chosen, keeps the current folder.
        If Not fbrwSet.SelectedPath = "" Then
            Folder = fbrwSet.SelectedPath
        End If
        ' The stored path always ends in a backslash, e.g. D:\Comics becomes D:\Comics\.
        If Not Folder.Substring(Folder.Length - 1, 1) = "\" Then
            Folder = Folder + "\"
        End If
        ' Written to both the in-memory AppSettings and My.Settings and saved at once, so the
        ' choice persists across runs.
        AppSettings.SavePath = Folder
        My.Settings.SavePath = AppSettings.SavePath
        My.Settings.Save()
        txtFolder.Text = AppSettings.SavePath
    End Sub

    ''' <summary>
    ''' These border changes give a hover and pressed look; under Mono only the MouseUp reset stays
    ''' attached.
    ''' </summary>
    Private Sub SetFolder_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SetFolder.MouseDown
        SetFolder.BorderStyle = BorderStyle.Fixed3D
    End Sub

    Private Sub SetFolder_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles SetFolder.MouseEnter
        SetFolder.BorderStyle = BorderStyle.FixedSingle
    End Sub

    Private Sub SetFolder_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles SetFolder.MouseLeave
        SetFolder.BorderStyle = BorderStyle.None
    End Sub

    Private Sub SetFolder_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SetFolder.MouseUp
        Me.SetFolder.BorderStyle = System.Windows.Forms.BorderStyle.None
    End Sub
#End Region

#Region "软件更新功能"

    ''' <summary>
    ''' Outcome of the last update check: 1 newer version found, 0 up to date, -1 failure; it is 0
    ''' until a check finishes.
    ''' </summary>
    Private updateState As Int32 = 0
    Private Sub bgwCheckUpdate_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgwCheckUpdate.DoWork
        ' Both notice pages are fetched, even when the first succeeds, and decoded as GB2312; the
        ' first non-empty one is used.
        Dim HTML As String = Network.GetCode("http://update.example/notice1", System.Text.Encoding.GetEncoding("GB2312"))
        Dim HTML2 As String = Network.GetCode("http://update.example/notice2", System.Text.Encoding.GetEncoding("GB2312"))
        Dim Pos As Integer
        Dim PosEnd As Integer
        Dim Pos2 As Integer
        Dim PosEnd2 As Integer
        If HTML.Length <> 0 Then
            ' The payload lies between a seven-character start marker and an end marker, and +7
            ' skips the start marker. A missing end marker makes the Substring length negative,
            ' and the exception reaches RunWorkerCompleted as e.Error.
            Pos = HTML.IndexOf("&&&&&&&") + 7
            PosEnd = HTML.IndexOf("#######")
            HTML = HTML.Substring(Pos, PosEnd - Pos)
            HTML = HTML.Replace("<br>", "")
            HTML = HTML.Replace("&nbsp;", "")
            HTML = HTML.Replace("嘎嘎嘎", "")
            ' After markup is stripped the text is split on carriage returns: element 1 must hold
            ' the version number (CLng throws otherwise), element 2 the download address, and
            ' elements 3 onward the release notes.
            AppSettings.updateInfo = HTML.Split(vbCr)
            AppSettings.newVersion = CLng(AppSettings.updateInfo(1))
        ElseIf HTML2.Length <> 0 Then
            Pos2 = HTML2.IndexOf("&&&&&&&") + 7
            PosEnd2 = HTML2.IndexOf("#######")
            HTML2 = HTML2.Substring(Pos2, PosEnd2 - Pos2)
            HTML2 = HTML2.Replace("<br>", "")
            HTML2 = HTML2.Replace("&nbsp;", "")
            HTML2 = HTML2.Replace("嘎嘎嘎", "")
            AppSettings.updateInfo = HTML2.Split(vbCr)
            AppSettings.newVersion = CLng(AppSettings.updateInfo(1))
        Else
            ' Both pages empty: failure is recorded without comparing versions.
            updateState = -1
            Exit Sub
        End If
        ' Only a strictly greater number counts as an update; an equal or lower one gives 0.
        If AppSettings.newVersion > AppSettings.currentVersion Then
            updateState = 1
        Else
            updateState = 0
        End If
    End Sub

    Private Sub bgwCheckUpdate_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgwCheckUpdate.RunWorkerCompleted
        ' Any DoWork exception overrides whatever updateState held, including a 1 left by an
        ' earlier check.
        If e.Error IsNot Nothing Then updateState = -1
        If updateState = 1 Then
            lblUpdate.Text = "软件已有最新版更新,请按下此按钮更新→"
        ElseIf updateState = 0 Then
            lblUpdate.Text = "当前软件版本暂无可用更新→"
        Else
            lblUpdate.Text = "查询更新时出现错误,请检查您的网络设置→"
        End If
    End Sub

    Private Sub tsbCheckUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbCheckUpdate.Click
        ' IsBusy is tested first so updateState is not read while a check may still be writing it.
        If bgwCheckUpdate.IsBusy Then
            MsgBox("正在检查版本更新，请稍等几秒种后再次检查更新", MsgBoxStyle.Information, "软件更新")
        ElseIf updateState = 1 Then
            Dim UpdatePath As String
            Dim foldbrUpdate As FolderBrowserDialog
            If MsgBox("当前版本为:" & AppSettings.currentVersion.ToString() & vbCrLf & "有新版本" & AppSettings.newVersion.ToString & "可供升级，是否升级？", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "发现新版本") = MsgBoxResult.Yes Then
                ' C:\ is the fallback when the folder dialog returns an empty path.
                UpdatePath = "C:\"
                foldbrUpdate = New FolderBrowserDialog
                foldbrUpdate.Description = "请选择要下载到的文件夹"
                foldbrUpdate.RootFolder = Environment.SpecialFolder.MyComputer
                foldbrUpdate.ShowDialog()
                If Not foldbrUpdate.SelectedPath = "" Then
                    UpdatePath = foldbrUpdate.SelectedPath
                End If
                If Not UpdatePath.Substring(UpdatePath.Length - 1, 1) = "\" Then
                    UpdatePath = UpdatePath + "\"
                End If
                UpdatePath = UpdatePath + "迅雷漫画下载工具" & AppSettings.newVersion.ToString & ".exe"
                ' A file with the same versioned name is deleted first; DownloadFile also
                ' overwrites, shows its progress UI and uses a 100 ms connection timeout.
                If My.Computer.FileSystem.FileExists(UpdatePath) Then
                    My.Computer.FileSystem.DeleteFile(UpdatePath)
                End If
                My.Computer.Network.DownloadFile(AppSettings.updateInfo(2), UpdatePath, "", "", True, 100, True)
                Dim Update As String = "下载完成！" & vbCrLf & "当前版本为：" & AppSettings.updateInfo(1) & vbCrLf & "已被下载到" & UpdatePath & vbCrLf & vbCrLf & "此版本更新信息："
                ' Release notes start at element 3, after the version in 1 and the address in 2.
                For UpdateCount As Int32 = 3 To UBound(AppSettings.updateInfo)
                    Update = Update & AppSettings.updateInfo(UpdateCount) & vbCrLf
                Next
                MsgBox(Update, MsgBoxStyle.Information, "下载完成！")
                ' Explorer's /select switch opens the folder with the downloaded file highlighted.
                Process.Start("explorer.exe", "/select," & UpdatePath)
            End If
        ElseIf updateState = 0 Then
            MsgBox("您使用的已经是最新版本，无需更新", MsgBoxStyle.Information, "软件更新")
        Else
            ' Any state other than 0 or 1 restarts the worker; the IsBusy branch above prevents a
            ' second concurrent run.
            MsgBox("刚才检测更新时出现错误，现在重新启动更新进程。请稍等几秒种后再次检查更新", MsgBoxStyle.Information, "软件更新")
            lblUpdate.Text = "正在检查版本更新..."
            bgwCheckUpdate.RunWorkerAsync()
        End If
    End Sub

#End Region

#Region "漫画列表点击"
    Private Sub btnList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnList.Click
        Process.Start("http://anime.xunlei.com/Book/sort")
    End Sub
#End Region

#Region "URL检查"
    Private Sub txtURL_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtURL.TextChanged
        ' An empty box clears the indicator and disables start without calling CheckURL.
        If txtURL.Text.Length = 0 Then
            picURL.Image = Nothing
            btnStart.Enabled = False
            Exit Sub
        End If
        If DownXunlei.CheckURL(txtURL.Text) Then
            picURL.Image = My.Resources.Right
            btnStart.Enabled = True
        Else
            picURL.Image = My.Resources.Wrong
            btnStart.Enabled = False
        End If
    End Sub
#End Region

#Region "异步处理"
    ''' <summary>
    ''' down lives from btnStart_Click until btnCancel_Click clears it; started lets FormMain_Resize
    ''' hide to the tray only while a download exists.
    ''' </summary>
    Private down As DownXunlei
    Private started As Boolean = False
    ''' <summary>
    ''' The three callbacks share one Object signature, so each casts back: TipText expects a
    ''' String, TipNumber a Double fraction, and Done ignores its argument.
    ''' </summary>
    Private Delegate Sub TipDelegate(ByVal obj As Object)
    Private TipTextDelegate As New TipDelegate(AddressOf TipText)
    Private TipNumberDelegate As New TipDelegate(AddressOf TipNumber)
    Private DoneDelegate As New TipDelegate(AddressOf Done)
    Private Sub TipText(ByVal e As Object)
        lblStatus.Text = DirectCast(e, String)
    End Sub
    Private Sub TipNumber(ByVal e As Object)
        ' The fraction is scaled to the bar's 0 to 100 range: 0.375 gives CInt(37.5) = 38 under
        ' round-half-to-even, and the label formats the same fraction with P.
        DownloadProgress.Value = CInt(DirectCast(e, Double) * 100)
        lblStatus.Text = String.Format("正在下载.....当前进度为：{0:P}", DirectCast(e, Double))
        TrayIcon.Text = lblStatus.Text
    End Sub
    Private Sub Done(ByVal e As Object)
        MsgBox("下载完成!", MsgBoxStyle.Information, "任务完成")
        ' btnCancel_Click tests this caption to tell a finished download from a running one.
        btnCancel.Text = "下载完成"
    End Sub
#End Region

#Region "下载按钮单击"
    Private Sub btnStart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStart.Click
        '动画切换效果
        For ctrlLocationBASE As Int32 = 10 To 1 Step -1
            ' Step k removes k² pixels, for k from 10 down to 1: from 338 the height goes 238,
            ' 157, 93, 44, then 8, and since 8 − 25 is negative the panel snaps to 0 with the
            ' download panel at its top. DoEvents repaints between steps.
            If PanelMain.Height - ctrlLocationBASE * ctrlLocationBASE < 0 Then
                PanelMain.Height = 0
                PanelDownload.Top = PanelMain.Top
                Exit For
            End If
            PanelMain.Height = PanelMain.Height - ctrlLocationBASE * ctrlLocationBASE
            PanelDownload.Top = PanelMain.Top + PanelMain.Height
            My.Application.DoEvents()
        Next

        '开始异步下载
        down = New DownXunlei(Me, TipNumberDelegate, TipTextDelegate, DoneDelegate) '准备异步下载类
        ' The form and the three delegates are passed in so DownXunlei can report progress, status
        ' and completion back here.
        down.Download(txtURL.Text, txtFolder.Text, chkOverwrite.Checked) '开始下载
        started = True
    End Sub

#End Region

#Region "取消单击"
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' The finished branch skips confirmation and Cancel. Both branches reset the progress UI,
        ' drop down, clear started and grow PanelMain by k² for k = 1 to 10, 385 pixels in all,
        ' keeping PanelDownload just below it.
        If btnCancel.Text = "下载完成" Then
            My.Application.DoEvents()
            DownloadProgress.Value = 0
            lblStatus.Text = "正在下载,请稍候..."
            down = Nothing
            started = False
            '动画切换效果
            Dim ctrlLocationBASE As Int32 = 1
            While ctrlLocationBASE <= 10
                PanelMain.Height = PanelMain.Height + ctrlLocationBASE * ctrlLocationBASE
                PanelDownload.Top = PanelMain.Top + PanelMain.Height
                My.Application.DoEvents()
                ctrlLocationBASE += 1
            End While
            ' Restoring the caption re-arms the confirmation branch for the next download.
            btnCancel.Text = "取消下载"
        Else
            If MsgBox("你真的想退出当前下载任务吗?)", MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo + MsgBoxStyle.Question, "取消下载") = MsgBoxResult.Yes Then
                ' Cancel is requested before down is released, so the running download is told to
                ' stop first.
                down.Cancel()
                My.Application.DoEvents()
                DownloadProgress.Value = 0
                lblStatus.Text = "正在下载,请稍候..."
                down = Nothing
                started = False
                '动画切换效果
                Dim ctrlLocationBASE As Int32 = 1
                While ctrlLocationBASE <= 10
                    PanelMain.Height = PanelMain.Height + ctrlLocationBASE * ctrlLocationBASE
                    PanelDownload.Top = PanelMain.Top + PanelMain.Height
                    My.Application.DoEvents()
                    ctrlLocationBASE += 1
                End While
            End If
        End If
    End Sub
#End Region

#Region "是否自动覆盖"
    Private Sub chkOverwrite_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkOverwrite.CheckedChanged
        ' Setting Checked in FormMain_Load can also raise this event, saving the loaded value
        ' again.
        My.Settings.OverWrite = chkOverwrite.Checked
        My.Settings.Save()
    End Sub
#End Region

#Region "最小化缩到任务栏"
    Private Sub FormMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Minimizing hides the window, leaving the tray icon, only while a download is started;
        ' otherwise it minimizes normally.
        If Me.WindowState = FormWindowState.Minimized AndAlso started Then
            Me.Hide()
        End If
    End Sub

    Private Sub TrayIcon_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TrayIcon.MouseDoubleClick
        ' Show comes first so a form hidden by FormMain_Resize reappears before its state is
        ' restored.
        Me.Show()
        Me.WindowState = FormWindowState.Normal
    End Sub
#End Region

    Private Sub tsbAbout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbAbout.Click
        FormAbout.ShowDialog()
    End Sub
End Class
