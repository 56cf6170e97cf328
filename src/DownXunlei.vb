' Downloads comic pictures from the site's book pages and chapter pages into folders named after
' the book and chapter. Download picks a worker thread by URL prefix. The worker fetches the page
' through Network.GetCode and cuts titles and URLs out of the HTML by string markers. It then
' fills the two parallel lists PictureAddress and PictureSavePath, and DownAndSave fetches each
' entry. Progress, status text and completion reach the UI only through the delegates run by
' m_MyForm.Invoke. Download must set m_Savepath and m_Overwrite before the thread starts, because
' the worker reads them.
Imports System.Threading
Imports System.IO
Imports System.Text


Public Class DownXunlei
    ''' <summary>
    ''' Decodes every page fetched by the workers; set it before calling Download.
    ''' </summary>
    Public HTMLEncode As Encoding = Encoding.UTF8
    ''' <summary>
    ''' Every delegate below is run via this form's Invoke, so it executes on the UI thread while
    ''' the worker waits.
    ''' </summary>
    Private m_MyForm As Form
    Private m_ReportProgressNumberDelegate As [Delegate]
    Private m_ReportProgressTextDelegate As [Delegate]
    Private m_DoneDelegate As [Delegate]

    Private m_IsWorking As Boolean = False

    Private m_Overwrite As Boolean = False

    ''' <summary>
    ''' After Download this always ends in "\", so the workers append folder names directly.
    ''' </summary>
    Private m_Savepath As String = ""

    ''' <summary>
    ''' Worker thread from the last Download; Cancel aborts it, so Cancel needs a prior Download
    ''' that started one.
    ''' </summary>
    Private t As Thread

    ''' <summary>
    ''' Picture paths parsed from a chapter page are relative; this prefix makes them absolute.
    ''' </summary>
    Public Shared ReadOnly PicAddress As String = "http://images.mh.xunlei.com/origin/"
    Public Shared ReadOnly BookAddress As String = "http://anime.xunlei.com/Book/category/"
    Public Shared ReadOnly ChapterAddress As String = "http://images.anime.xunlei.com/book/segment/"

    Public Sub New(ByVal myForm As Form, ByVal delegateReportNumber As [Delegate], ByVal delegateReportText As [Delegate], ByVal delegateDone As [Delegate])
        m_MyForm = myForm
        m_ReportProgressNumberDelegate = delegateReportNumber
        m_ReportProgressTextDelegate = delegateReportText
        m_DoneDelegate = delegateDone
    End Sub

    ''' <summary>
    ''' Returns the text between "&lt;title&gt;" (7 characters, hence +7) and the suffix marker.
    ''' "&lt;title&gt;Book - Ch 3 - 漫画在线&lt;/title&gt;" gives "Book - Ch 3 ", with its trailing
    ''' space. If the suffix is absent, iEnd is -1 and Substring raises ArgumentOutOfRangeException.
    ''' </summary>
    Private Function GetTitle(ByVal HTMLCode As String) As String
        Dim iStart, iEnd As Integer
        iStart = HTMLCode.IndexOf("<title>") + 7
        iEnd = HTMLCode.IndexOf("- 漫画在线</title>")
        Return HTMLCode.Substring(iStart, iEnd - iStart)
    End Function

    ''' <summary>
    ''' Makes a title usable as one folder name: each invalid file-name character becomes "_", and
    ''' trailing dots and spaces are dropped. "a/b. " becomes "a_b", and a name left empty becomes
    ''' "_".
    ''' </summary>
    Private Function ToFolderName(ByVal name As String) As String
        For Each c As Char In Path.GetInvalidFileNameChars()
            name = name.Replace(c, "_"c)
        Next
        name = name.TrimEnd("."c, " "c)
        If name.Length = 0 Then name = "_"
        Return name
    End Function

    ''' <summary>
    ''' "Book - Ch 3 " splits to {"Book", "Ch 3 "}; callers read index 1, so the title needs at
    ''' least one " - ". After GetTitle the suffix is normally already gone, and the Replace changes
    ''' nothing.
    ''' </summary>
    Private Function GetTitles(ByVal Title As String) As String()
        Title = Title.Replace(" - 漫画在线", "")
        Return Title.Split(New String() {" - "}, StringSplitOptions.None)
    End Function

    ''' <summary>
    ''' Network.GetCode answers "" for a page it can't fetch. This reports it, as the parsers report a
    ''' page without its parts, and the caller then ends the job.
    ''' </summary>
    Private Function PageFetched(ByVal HTMLCode As String) As Boolean
        If HTMLCode.Length = 0 Then
            ' MsgBox runs on the worker thread and holds it until the user closes the box.
            MsgBox("未能取得网页源代码！请检查您的网页地址是否填入正确。", MsgBoxStyle.Critical, "出现错误")
            Return False
        End If
        Return True
    End Function

    Private Function GetPicturesURL(ByVal HTMLCode As String) As String()
        Dim iStart, iEnd As Integer
        ' IndexOf gives -1 when the marker is absent, so iStart is then -1 + 33 = 32, which the
        ' check below catches. 33 skips the 29-character marker and four more characters.
        iStart = HTMLCode.IndexOf("var images_arr = new Array();") + 33
        iEnd = HTMLCode.IndexOf("var page = 1;")
        If iStart = 32 Or iEnd = -1 Then
            MsgBox("未找到图片源地址！请检查您的网页地址是否填入正确。", MsgBoxStyle.Critical, "出现错误")
            Return Nothing
        End If
        ' The length drops the four characters just before "var page = 1;".
        HTMLCode = HTMLCode.Substring(iStart, iEnd - iStart - 4)
        ' Each removed vbCrLf shortens the text by 2, so LineCount is twice the number of line
        ' breaks. The loop strips index markers "[1]" up to LineCount + 1, which covers every entry
        ' even when there is only one.
        Dim LineCount As Integer = HTMLCode.Length - HTMLCode.Replace(vbCrLf, "").Length
        For i As Integer = 1 To LineCount + 1
            HTMLCode = HTMLCode.Replace("[" & i.ToString & "]", "")
        Next
        ' With the index markers gone, a line such as Tab & "images_arr[2] = 'x/y.jpg';" is left
        ' as "x/y.jpg".
        HTMLCode = HTMLCode.Replace(ControlChars.Tab & "images_arr = '", "")
        HTMLCode = HTMLCode.Replace("';", "")
        HTMLCode = HTMLCode.Replace(vbLf, "")
        ' Removing vbLf leaves a lone CR between entries, so splitting on CR gives one relative
        ' path per element.
        Dim PictureURL() As String = HTMLCode.Split(ControlChars.Cr)
        For i As Integer = 0 To UBound(PictureURL)
            PictureURL(i) = PicAddress & PictureURL(i)
        Next
        Return PictureURL
    End Function

    Private Function GetChaptersURL(ByVal UrlCode As String) As String()
        ' The marker is 38 characters, so a missing marker shows as ListStart = 38 (-1 + 39).
        Dim ListStart As Integer = UrlCode.IndexOf("<ul class=""cartoon_txt_list clearfix"">") + 39
        Dim ListEnd As Integer = UrlCode.IndexOf(ControlChars.Tab & ControlChars.Tab & ControlChars.Tab & ControlChars.Tab & ControlChars.Tab & "</ul>")
        If ListStart = 38 Or ListEnd = -1 Then
            MsgBox("未找到漫画列表地址！请检查您的网页地址是否填入正确。", MsgBoxStyle.Critical, "出现错误")
            Return Nothing
        End If

        UrlCode = UrlCode.Substring(ListStart, ListEnd - ListStart - 1)
        UrlCode = UrlCode.Replace(ControlChars.Tab, "")
        UrlCode = UrlCode.Replace(vbLf, "")
        UrlCode = UrlCode.Replace(vbCr, "")
        ' Each item, <li>· <a href="U" target="_blank">N</a></li>, is reduced step by step to "U"
        ' & vbCrLf & "N" & vbCrLf.
        UrlCode = UrlCode.Replace("<li>· <a href=", "")
        UrlCode = UrlCode.Replace("</a>", "")
        UrlCode = UrlCode.Replace(" target=", "")
        UrlCode = UrlCode.Replace("_blank", "")
        UrlCode = UrlCode.Replace(Chr(34), "")
        UrlCode = UrlCode.Replace("</li>", vbCrLf)
        UrlCode = UrlCode.Replace(">", vbCrLf)

        ' Splitting on CR yields U1, N1, U2, N2 … then a last "\n", which ReDim drops. Every
        ' element after the first begins with the LF left by the preceding vbCrLf.
        Dim Lines() As String = UrlCode.Split(ControlChars.Cr)
        ReDim Preserve Lines(Lines.Length - 2)

        Return Lines
    End Function

    ''' <summary>
    ''' A URL matching neither prefix starts no thread and leaves t as it was; CheckURL applies the
    ''' same test beforehand.
    ''' </summary>
    Public Sub Download(ByVal url As String, ByVal savePath As String, ByVal overwrite As Boolean)
        m_Overwrite = overwrite
        If savePath.EndsWith("\") Then
            m_Savepath = savePath
        Else
            m_Savepath = savePath & "\"
        End If
        If url.StartsWith(BookAddress) Then
            t = New Thread(AddressOf DownloadByBook)
            t.Start(url)
        ElseIf url.StartsWith(ChapterAddress) Then
            t = New Thread(AddressOf DownloadByChapter)
            t.Start(url)
        End If
    End Sub

    Public Sub Cancel()
        t.Abort()
        ' Lets the calling thread process pending window messages right after the abort request.
        My.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Worker for a book page. Any page that fails to fetch or parse ends the job at once, and the
    ''' done delegate is not called.
    ''' </summary>
    Private Sub DownloadByBook(ByVal url As Object)
        Tip("正在取得网页源代码")
        Dim CurrentUrlCode As String = Network.GetCode(url, HTMLEncode)
        If Not PageFetched(CurrentUrlCode) Then Exit Sub
        Dim Title As String = ToFolderName(GetTitle(CurrentUrlCode))
        Dim Chapters() As String = GetChaptersURL(CurrentUrlCode)
        If Chapters Is Nothing Then Exit Sub
        Tip("正在建立任务列表,请稍候")
        If My.Computer.FileSystem.DirectoryExists(m_Savepath & Title & "\") = False Then
            My.Computer.FileSystem.CreateDirectory(m_Savepath & Title & "\")
        End If
        Dim ChapterTitle As String

        ' Chapters alternates URL and name, so stepping by 2 visits only the URLs.
        For index As Integer = 0 To Chapters.Length - 1 Step 2
            Dim ChapterUrlCode As String = Network.GetCode(Chapters(index), HTMLEncode)
            If Not PageFetched(ChapterUrlCode) Then Exit Sub
            ' Index 1 of the chapter page's title is the chapter name.
            ChapterTitle = ToFolderName(GetTitles(GetTitle(ChapterUrlCode))(1))
            My.Application.DoEvents()
            Dim Pictures() As String = GetPicturesURL(ChapterUrlCode)
            If Pictures Is Nothing Then Exit Sub
            For i As Integer = 1 To Pictures.Length
                PictureAddress.Add(Pictures(i - 1))
                ' Files are numbered from 1 and padded to five digits: the third picture is saved
                ' as 00003.JPG.
                PictureSavePath.Add(m_Savepath & Title & "\" & ChapterTitle & "\" & Format(i, "00000") & ".JPG")
            Next
            If My.Computer.FileSystem.DirectoryExists(m_Savepath & Title & "\" & ChapterTitle & "\") = False Then
                My.Computer.FileSystem.CreateDirectory(m_Savepath & Title & "\" & ChapterTitle & "\")
            End If
        Next
        Tip("任务列表建立完毕，正在启动下载线程")
        ' Runs on this worker thread and returns only when every entry has been handled. The lists
        ' are cleared afterwards, so the next job starts empty.
        DownAndSave()
        PictureAddress.Clear()
        PictureSavePath.Clear()
        Tip("当前任务下载完毕")
        m_MyForm.Invoke(m_DoneDelegate, New Object() {Nothing})
    End Sub

    ''' <summary>
    ''' Worker for a single chapter page; its title supplies both the book folder (index 0) and the
    ''' chapter folder (index 1).
    ''' </summary>
    Private Sub DownloadByChapter(ByVal url As Object)
        Tip("正在取得网页源代码")
        Dim CurrentUrlCode As String = Network.GetCode(url, HTMLEncode)
        If Not PageFetched(CurrentUrlCode) Then Exit Sub
        Dim Titles() As String = GetTitles(GetTitle(CurrentUrlCode))
        Titles(0) = ToFolderName(Titles(0))
        Titles(1) = ToFolderName(Titles(1))
        Tip("正在建立任务列表,请稍候")
        If My.Computer.FileSystem.DirectoryExists(m_Savepath & Titles(0) & "\") = False Then
            My.Computer.FileSystem.CreateDirectory(m_Savepath & Titles(0) & "\")
        End If
        If My.Computer.FileSystem.DirectoryExists(m_Savepath & Titles(0) & "\" & Titles(1) & "\") = False Then
            My.Computer.FileSystem.CreateDirectory(m_Savepath & Titles(0) & "\" & Titles(1) & "\")
        End If
        Dim Pictures() As String = GetPicturesURL(CurrentUrlCode)
        If Pictures Is Nothing Then Exit Sub
        For i As Integer = 1 To Pictures.Length
            PictureAddress.Add(Pictures(i - 1))
            PictureSavePath.Add(m_Savepath & Titles(0) & "\" & Titles(1) & "\" & Format(i, "00000") & ".JPG")
        Next
        Tip("任务列表建立完毕，正在启动下载线程")
        DownAndSave()
        PictureAddress.Clear()
        PictureSavePath.Clear()
        Tip("当前任务下载完毕")
        m_MyForm.Invoke(m_DoneDelegate, New Object() {Nothing})
    End Sub

    ''' <summary>
    ''' Progress is (index + 1) / (count + 1), the share of pictures done. With 5 pictures it reports
    ''' 0.2, 0.4, … 1.0; with one, 1.0.
    ''' </summary>
    Private Sub DownAndSave()
        ' count is the last index; with an empty list the loop does not run and no progress is
        ' reported.
        Dim count As Integer = PictureAddress.Count - 1
        For index As Integer = 0 To count
            ' Existing files are skipped unless overwrite was requested.
            If File.Exists(PictureSavePath(index)) = False Or m_Overwrite = True Then
                ' No credentials, no progress dialog, and a 100000 ms timeout; an existing file is
                ' replaced. A picture that fails is reported and its empty file removed, so a later run
                ' fetches it again; the rest are still downloaded.
                Try
                    My.Computer.Network.DownloadFile(PictureAddress(index), PictureSavePath(index), "", "", False, 100000, True)
                Catch ex As Net.WebException
                    MsgBox("下载图片失败！" & PictureAddress(index), MsgBoxStyle.Critical, "出现错误")
                    File.Delete(PictureSavePath(index))
                End Try
            End If
            ' Runs for skipped files too, so the bar reaches 1.0 even when nothing is downloaded.
            ' Dividing Integers with / yields a Double.
            m_MyForm.Invoke(m_ReportProgressNumberDelegate, (index + 1) / (count + 1))
        Next
    End Sub

    ''' <summary>
    ''' A String goes to the text delegate and a Double to the number delegate; both wait for the UI
    ''' thread.
    ''' </summary>
    Private Sub Tip(ByVal Info As String)
        m_MyForm.Invoke(m_ReportProgressTextDelegate, Info)
    End Sub

    Private Sub Tip(ByVal Info As Double)
        m_MyForm.Invoke(m_ReportProgressNumberDelegate, Info)
    End Sub

    ''' <summary>
    ''' Uses the same prefix test as Download, so a URL passing it always starts a worker.
    ''' </summary>
    Public Shared Function CheckURL(ByVal url As String) As Boolean
        If url.StartsWith(BookAddress) OrElse url.StartsWith(ChapterAddress) Then
            Return True
        End If
        Return False
    End Function

    Private m_Paused As Boolean = False
    Public Property Pause As Boolean
        Get
            Return m_Paused
        End Get
        Set(ByVal value As Boolean)
            m_Paused = value
        End Set
    End Property

    ''' <summary>
    ''' Parallel lists: the same index is the same picture. Workers fill them, DownAndSave reads
    ''' them, and they are cleared after each finished job.
    ''' </summary>
    Private PictureAddress As New List(Of String)
    Private PictureSavePath As New List(Of String)
End Class
