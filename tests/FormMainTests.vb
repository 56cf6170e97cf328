<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The main window as the program makes it: My.Forms.FormMain, shown so that FormMain_Load runs.
''' </summary>
Public Class FormMainTests
    Implements IDisposable

    Private ReadOnly form As FormMain

    Public Sub New()
        form = My.Forms.FormMain
        form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Close()
    End Sub

    ''' <summary>
    ''' Runs check on the next modal form that opens, then closes that form.
    ''' </summary>
    Private Sub WhenDialogOpens(ByVal check As Action(Of Form))
        Dim handler As EventHandler = Nothing
        handler = Sub(sender, e)
                      For Each open As Form In Application.OpenForms
                          If open.Modal Then
                              RemoveHandler Application.Idle, handler
                              check(open)
                              open.Close()
                              Exit Sub
                          End If
                      Next
                  End Sub
        AddHandler Application.Idle, handler
    End Sub

    <Fact>
    Public Sub StartShowsTheSavedFolderAndOverwriteChoice()
        Assert.Equal(My.Settings.SavePath, form.txtFolder.Text)
        Assert.Equal(My.Settings.OverWrite, form.chkOverwrite.Checked)
        Assert.NotNull(form.Icon)
    End Sub

    <Fact>
    Public Sub UrlCheckMarksTheAddressAndEnablesStart()
        Dim right As Color = My.Resources.Right.GetPixel(0, 0)
        Dim wrong As Color = My.Resources.Wrong.GetPixel(0, 0)
        For Each address As String In {DownXunlei.BookAddress & "1", DownXunlei.ChapterAddress & "1"}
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
        WhenDialogOpens(Sub(dialog) form.fbrwSet.SelectedPath = chosen)
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form.SetFolder, {EventArgs.Empty})
        Assert.Equal(chosen & "\", My.Settings.SavePath)
        Assert.Equal(chosen & "\", form.txtFolder.Text)
    End Sub

    <Fact>
    Public Sub OverwriteCheckBoxIsSaved()
        form.chkOverwrite.Checked = Not form.chkOverwrite.Checked
        Assert.Equal(form.chkOverwrite.Checked, My.Settings.OverWrite)
        form.chkOverwrite.Checked = Not form.chkOverwrite.Checked
        Assert.Equal(form.chkOverwrite.Checked, My.Settings.OverWrite)
    End Sub

    <Fact>
    Public Sub AboutBoxShowsTitleAndVersion()
        Dim shown As String = ""
        WhenDialogOpens(Sub(dialog) shown = CType(dialog, FormAbout).lblTitle.Text & " " & CType(dialog, FormAbout).lblVersion.Text)
        form.tsbAbout.PerformClick()
        Assert.Equal(form.Text & " 版本 81216", shown)
    End Sub
End Class
