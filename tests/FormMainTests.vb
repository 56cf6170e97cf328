<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The main window as the program makes it: My.Forms.FormMain, shown so that FormMain_Load runs,
''' with the site stand-in answering its web requests.
''' </summary>
Public Class FormMainTests
    Implements IDisposable

    ''' <summary>
    ''' Default instance from My.Forms; Dispose closes it, so the next test's constructor gets a new
    ''' window from the same accessor.
    ''' </summary>
    Private ReadOnly form As FormMain
    Private Const FolderDialog As String = "Browse For Folder" 'Mono 的 FolderBrowserDialog 窗口标题
    ''' <summary>
    ''' Captions awaiting a dialog, each with an optional check; an entry is removed once handled,
    ''' so an empty dictionary proves each expected dialog appeared.
    ''' </summary>
    Private ReadOnly dialogs As New Dictionary(Of String, Action(Of Form))
    ''' <summary>
    ''' A Windows Forms timer ticks on the UI thread whenever messages are pumped, also inside a
    ''' modal dialog, which lets tests act on dialogs that block the calling code.
    ''' </summary>
    Private WithEvents watch As New Timer With {.Interval = 50}

    Public Sub New()
        TestSite.UseProxy(TestSite.Port)
        form = My.Forms.FormMain
        form.Show()
        watch.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        watch.Dispose()
        form.Close()
    End Sub

    ''' <summary>
    ''' Runs check on the modal form titled caption when it opens, then closes that form unless
    ''' check did.
    ''' </summary>
    Private Sub WhenDialogOpens(ByVal caption As String, Optional ByVal check As Action(Of Form) = Nothing)
        ' Indexing rather than Add lets a caption be registered again, replacing an entry not yet
        ' used.
        dialogs(caption) = check
    End Sub

    Private Sub watch_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles watch.Tick
        For Each open As Form In Application.OpenForms
            If open.Modal AndAlso dialogs.ContainsKey(open.Text) Then
                Dim check As Action(Of Form) = dialogs(open.Text)
                dialogs.Remove(open.Text)
                If check IsNot Nothing Then check(open)
                ' A check that set DialogResult has already ended the modal loop; otherwise the
                ' dialog is closed here.
                If open.DialogResult = DialogResult.None Then open.Close()
                ' Leaving after one form stops enumerating Application.OpenForms, which the Close
                ' may have changed; any other registered dialog waits for a later tick.
                Exit Sub
            End If
        Next
    End Sub

    Private Sub WaitUntil(ByVal condition As Func(Of Boolean))
        ' The 30-second limit fails a stuck wait with timed out instead of hanging the run.
        Dim deadline As Date = Now.AddSeconds(30)
        Do Until condition()
            Assert.True(Now < deadline, "timed out")
            ' Pumping messages lets the watch timer, worker-thread Invoke calls and
            ' BackgroundWorker events run while the test waits.
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>
    ''' Starts a download from the window into folder (a new one when none is given) and returns it.
    ''' </summary>
    Private Function StartDownload(ByVal url As String, ByVal overwrite As Boolean, Optional ByVal folder As String = Nothing) As String
        ' A random name under the site copy gives each download a folder that does not exist yet.
        If folder Is Nothing Then folder = IO.Path.Combine(TestSite.Root, IO.Path.GetRandomFileName())
        form.txtURL.Text = url
        form.txtFolder.Text = folder
        form.chkOverwrite.Checked = overwrite
        form.btnStart.PerformClick()
        Return folder
    End Function

    ''' <summary>
    ''' Waits for the "下载完成!" message and the "下载完成" button, whose click returns to the main panel.
    ''' </summary>
    Private Sub WaitForDone()
        ' Registered before waiting, so the completion message box is closed whenever it appears.
        WhenDialogOpens("任务完成")
        WaitUntil(Function() form.btnCancel.Text = "下载完成")
        form.btnCancel.PerformClick()
        Assert.Equal("取消下载", form.btnCancel.Text)
        Assert.True(form.PanelMain.Height > 300)
    End Sub

    Private Sub AssertPicture(ByVal folder As String, ByVal chapter As Integer, ByVal number As Integer)
        Dim saved As String = String.Format("{0}/示例漫画/第{1}话/{2:00000}.JPG", folder, chapter, number)
        Dim served As String = TestSite.Served(String.Format("{0}1001/{1}/{2}.jpg", DownXunlei.PicAddress, chapter, number))
        Assert.Equal(IO.File.ReadAllBytes(served), IO.File.ReadAllBytes(saved))
    End Sub

    Private Function PrivateField(ByVal owner As Object, ByVal name As String) As Object
        ' Finds only non-public instance fields; a wrong name makes GetField return Nothing and
        ' GetValue fail.
        Return owner.GetType().GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(owner)
    End Function

    ''' <summary>
    ''' Raises an event of control the way a user's click does, through its non-public On… method.
    ''' </summary>
    Private Sub Raise(ByVal control As Object, ByVal method As String, ByVal e As EventArgs)
        ' The event argument goes in as the single element of the Invoke argument array.
        control.GetType().GetMethod(method, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(control, {e})
    End Sub

    Private Function CheckForUpdate() As String
        ' RunWorkerAsync throws while the worker is busy, so callers let any earlier check finish
        ' first.
        form.bgwCheckUpdate.RunWorkerAsync()
        ' IsBusy turns False in the UI-thread callback that raises RunWorkerCompleted, so the
        ' label already holds this check's result.
        WaitUntil(Function() Not form.bgwCheckUpdate.IsBusy)
        Return form.lblUpdate.Text
    End Function

    <Fact>
    Public Sub StartShowsTheSavedFolderAndOverwriteChoice()
        Assert.Equal(My.Settings.SavePath, form.txtFolder.Text)
        Assert.Equal(My.Settings.OverWrite, form.chkOverwrite.Checked)
        Assert.NotNull(form.Icon)
    End Sub

    <Fact>
    Public Sub UrlCheckMarksTheAddressAndEnablesStart()
        ' Comparing the top-left pixel tells the two mark images apart without relying on object
        ' identity.
        Dim right As Color = My.Resources.Right.GetPixel(0, 0)
        Dim wrong As Color = My.Resources.Wrong.GetPixel(0, 0)
        For Each address As String In {DownXunlei.BookAddress & "1", DownXunlei.ChapterAddress & "1"}
            ' Setting Text raises TextChanged at once, so button and image are checked right after
            ' each assignment.
            form.txtURL.Text = address
            Assert.True(form.btnStart.Enabled)
            Assert.Equal(right, CType(form.picURL.Image, Bitmap).GetPixel(0, 0))
        Next
        form.txtURL.Text = "http://example.com/Book/category/1"
        Assert.False(form.btnStart.Enabled)
        Assert.Equal(wrong, CType(form.picURL.Image, Bitmap).GetPixel(0, 0))
        form.txtURL.Text = ""
        Assert.False(form.btnStart.Enabled)
        Assert.Null(form.picURL.Image)
    End Sub

    <Fact>
    Public Sub ChosenFolderIsSavedWithATrailingBackslash()
        Dim chosen As String = IO.Path.Combine(IO.Path.GetTempPath(), "chosen")
        WhenDialogOpens(FolderDialog, Sub(dialog) form.fbrwSet.SelectedPath = chosen)
        Raise(form.SetFolder, "OnClick", EventArgs.Empty)
        Assert.Equal(chosen & "\", My.Settings.SavePath)
        Assert.Equal(chosen & "\", form.txtFolder.Text)
    End Sub

    <Fact>
    Public Sub OverwriteCheckBoxIsSaved()
        ' Flipped twice so the setting ends as it began; each flip must reach My.Settings at once.
        form.chkOverwrite.Checked = Not form.chkOverwrite.Checked
        Assert.Equal(form.chkOverwrite.Checked, My.Settings.OverWrite)
        form.chkOverwrite.Checked = Not form.chkOverwrite.Checked
        Assert.Equal(form.chkOverwrite.Checked, My.Settings.OverWrite)
    End Sub

    <Fact>
    Public Sub AboutBoxShowsTitleAndVersion()
        Dim shown As String = ""
        WhenDialogOpens("关于", Sub(dialog) shown = CType(dialog, FormAbout).lblTitle.Text & " " & CType(dialog, FormAbout).lblVersion.Text)
        form.tsbAbout.PerformClick()
        ' Ties the test to current version 81216, which the update notice below is compared
        ' against.
        Assert.Equal(form.Text & " 版本 81216", shown)
    End Sub

    <Fact>
    Public Sub ChapterDownloadSavesEveryPicture()
        Dim folder As String = StartDownload(DownXunlei.ChapterAddress & "1001/1.html", False)
        WaitForDone()
        AssertPicture(folder, 1, 1)
        AssertPicture(folder, 1, 2)
    End Sub

    <Fact>
    Public Sub BookDownloadSavesEveryChapter()
        Dim folder As String = StartDownload(DownXunlei.BookAddress & "1001.html", False)
        WaitForDone()
        ' Book 1001 lists chapter 1 with two pictures and chapter 2 with three.
        For Each picture As Integer() In {({1, 1}), ({1, 2}), ({2, 1}), ({2, 2}), ({2, 3})}
            AssertPicture(folder, picture(0), picture(1))
        Next
    End Sub

    <Fact>
    Public Sub PageWithoutItsPartsOrAMissingPictureIsReportedAndTheProgramGoesOn()
        Dim chapter As String = TestSite.Served(DownXunlei.ChapterAddress & "1001/1.html")
        Dim book As String = TestSite.Served(DownXunlei.BookAddress & "1001.html")
        ' Chapter 1 copied as chapter 3 with the markers images_arr and var page renamed, so the
        ' page lacks its picture array.
        IO.File.WriteAllText(chapter.Replace("1.html", "3.html"), IO.File.ReadAllText(chapter).Replace("images_arr", "x").Replace("var page", "x"))
        ' Book 1001 copied as 1002 with every </ul> removed, so its chapter list never ends.
        IO.File.WriteAllText(book.Replace("1001.html", "1002.html"), IO.File.ReadAllText(book).Replace("</ul>", ""))
        '没有图片数组的章节页、没有列表结尾的整本页、不存在的页：报错后取消，回到主面板
        For Each url As String In {DownXunlei.ChapterAddress & "1001/3.html", DownXunlei.BookAddress & "1002.html", DownXunlei.ChapterAddress & "1001/9.html"}
            WhenDialogOpens("出现错误")
            StartDownload(url, False)
            ' The worker thread is read through the form's field down and that object's field t.
            Dim worker As Threading.Thread = PrivateField(PrivateField(form, "down"), "t")
            WaitUntil(Function() Not worker.IsAlive)
            ' The error box appeared and was closed while the worker ran.
            Assert.Empty(dialogs)
            WhenDialogOpens("取消下载", Sub(dialog) dialog.DialogResult = DialogResult.Yes)
            form.btnCancel.PerformClick()
            Assert.True(form.PanelMain.Height > 300)
        Next
        '缺一张图片：报错，其余照常下载，不留空文件
        IO.File.WriteAllText(chapter.Replace("1.html", "5.html"), IO.File.ReadAllText(chapter).Replace("1001/1/1.jpg", "1001/1/missing.jpg"))
        WhenDialogOpens("出现错误")
        Dim folder As String = StartDownload(DownXunlei.ChapterAddress & "1001/5.html", False)
        WaitForDone()
        ' The missing picture leaves no file, yet the next picture of the chapter is still saved.
        Assert.False(IO.File.Exists(folder & "/示例漫画/第1话/00001.JPG"))
        AssertPicture(folder, 1, 2)
    End Sub

    <Fact>
    Public Sub ExistingPictureIsKeptUnlessOverwriteIsOn()
        Dim folder As String = IO.Path.Combine(TestSite.Root, IO.Path.GetRandomFileName())
        Dim existing As String = folder & "/示例漫画/第1话/00001.JPG"
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(existing))
        IO.File.WriteAllText(existing, "old")
        StartDownload(DownXunlei.ChapterAddress & "1001/1.html", False, folder)
        WaitForDone()
        ' Without overwrite the stale file survives while picture 2 is still fetched; the run with
        ' overwrite then replaces it.
        Assert.Equal("old", IO.File.ReadAllText(existing))
        AssertPicture(folder, 1, 2)
        StartDownload(DownXunlei.ChapterAddress & "1001/1.html", True, folder)
        WaitForDone()
        AssertPicture(folder, 1, 1)
    End Sub

    <Fact>
    Public Sub CancelStopsARunningDownload()
        '一个接受连接却从不回答的代理，使下载停在取得网页源代码处
        Dim silent As Net.Sockets.TcpListener = TestSite.UseSilentProxy()
        Dim folder As String = StartDownload(DownXunlei.BookAddress & "1001.html", False)
        ' The status shows the page-fetch step while the request through the silent proxy is
        ' pending.
        WaitUntil(Function() form.lblStatus.Text = "正在取得网页源代码")
        Dim worker As Threading.Thread = PrivateField(PrivateField(form, "down"), "t")
        WhenDialogOpens("取消下载", Sub(dialog) dialog.DialogResult = DialogResult.Yes)
        form.btnCancel.PerformClick()
        ' Join returns False if the worker is still alive after ten seconds.
        Assert.True(worker.Join(10000))
        Assert.Equal("正在下载,请稍候...", form.lblStatus.Text)
        Assert.True(form.PanelMain.Height > 300)
        ' Cancelled before any picture arrived, so the download folder was never created.
        Assert.False(IO.Directory.Exists(folder))
        silent.Stop()
    End Sub

    <Fact>
    Public Sub TrayDoubleClickShowsTheWindowAndClosingSavesTheSettings()
        form.Hide() 'FormMain_Resize 在下载中最小化时这样做；此处的 Xvfb 没有窗口管理器，无法最小化
        Raise(form.TrayIcon, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0))
        Assert.True(form.Visible)
        Dim flipped As Boolean = Not My.Settings.OverWrite
        My.Settings.OverWrite = flipped
        ' Closing saves the settings; Reload reads them back from storage, so the flipped value
        ' can only come from that save.
        form.Close()
        My.Settings.Reload()
        Assert.Equal(flipped, My.Settings.OverWrite)
    End Sub

    <Fact>
    Public Sub UpdateCheckSaysNewVersionNoUpdateOrError()
        Dim notice As String = TestSite.Served("http://update.example/notice1")
        Dim newer() As Byte = IO.File.ReadAllBytes(notice)
        Dim gb2312 As Text.Encoding = Text.Encoding.GetEncoding("GB2312")
        Try
            WaitUntil(Function() Not form.bgwCheckUpdate.IsBusy)
            Assert.Equal("软件已有最新版更新,请按下此按钮更新→", form.lblUpdate.Text)
            ' Decoding and re-encoding as GB2312 changes only the version digits; 81216 equals the
            ' current version.
            IO.File.WriteAllBytes(notice, gb2312.GetBytes(gb2312.GetString(newer).Replace("81217", "81216")))
            Assert.Equal("当前软件版本暂无可用更新→", CheckForUpdate())
            IO.File.WriteAllBytes(notice, gb2312.GetBytes(gb2312.GetString(newer).Replace("81217", "8121x")))
            Assert.Equal("查询更新时出现错误,请检查您的网络设置→", CheckForUpdate())
            IO.File.Delete(notice)
            Assert.Equal("查询更新时出现错误,请检查您的网络设置→", CheckForUpdate())
            '检查尚未结束时按下按钮：请用户稍候，不另起检查
            Dim silent As Net.Sockets.TcpListener = TestSite.UseSilentProxy()
            ' Through the silent proxy this check cannot finish, so the button is pressed while it
            ' is busy.
            form.bgwCheckUpdate.RunWorkerAsync()
            WhenDialogOpens("软件更新")
            form.tsbCheckUpdate.PerformClick()
            Assert.Empty(dialogs)
            TestSite.UseProxy(TestSite.Port)
            silent.Stop()
            WaitUntil(Function() Not form.bgwCheckUpdate.IsBusy)
            '出错之后，按钮重新检查更新
            IO.File.WriteAllBytes(notice, newer)
            WhenDialogOpens("软件更新")
            form.tsbCheckUpdate.PerformClick()
            WaitUntil(Function() Not form.bgwCheckUpdate.IsBusy)
            Assert.Equal("软件已有最新版更新,请按下此按钮更新→", form.lblUpdate.Text)
        Finally
            ' Restored even on failure, since the update download test needs the notice announcing
            ' 81217.
            IO.File.WriteAllBytes(notice, newer)
        End Try
    End Sub

    <Fact>
    Public Sub UpdateDownloadSavesTheAnnouncedFile()
        Dim folder As String = IO.Directory.CreateDirectory(IO.Path.Combine(TestSite.Root, IO.Path.GetRandomFileName())).FullName
        WaitUntil(Function() Not form.bgwCheckUpdate.IsBusy)
        WhenDialogOpens("发现新版本", Sub(dialog) dialog.DialogResult = DialogResult.Yes)
        ' The folder dialog window keeps its FolderBrowserDialog in the non-public field owner,
        ' where the chosen path is set.
        WhenDialogOpens(FolderDialog, Sub(dialog) CType(PrivateField(dialog, "owner"), FolderBrowserDialog).SelectedPath = folder)
        WhenDialogOpens("下载完成！")
        ' All three registered dialogs are handled during this one click, as the empty dictionary
        ' then checks.
        form.tsbCheckUpdate.PerformClick()
        Assert.Empty(dialogs)
        ' Single fails unless exactly one file ending in 81217.exe exists.
        Dim saved() As String = IO.Directory.GetFiles(folder, "*81217.exe")
        Assert.Equal(IO.File.ReadAllBytes(TestSite.Served("http://update.example/download/81217.exe")), IO.File.ReadAllBytes(saved.Single()))
        '不选文件夹时下载到 C:\，Mono 把它当作当前目录下名为 C: 的文件夹
        Dim drive As String = IO.Directory.CreateDirectory("C:").FullName
        Try
            WhenDialogOpens("发现新版本", Sub(dialog) dialog.DialogResult = DialogResult.Yes)
            ' Closing the folder dialog without a choice sends the download to the C: folder made
            ' above.
            WhenDialogOpens(FolderDialog)
            WhenDialogOpens("下载完成！")
            form.tsbCheckUpdate.PerformClick()
            Assert.True(IO.File.Exists(drive & "/迅雷漫画下载工具81217.exe"))
        Finally
            IO.Directory.Delete(drive, True)
        End Try
    End Sub
End Class
