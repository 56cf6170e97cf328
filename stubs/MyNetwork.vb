'本文件是 My.Computer.Network.DownloadFile 的替身：Mono 的 Visual Basic 运行库在 showUI 为 True 时，
'其自带的进度对话框会抛出 NullReferenceException。此处 My.Computer.Network 返回的 MyNetwork 在 showUI
'为 True 时一边下载一边显示一个简单的进度对话框，否则交给运行库自己的 DownloadFile。
Namespace My

    Partial Friend Class MyComputer
        Private ReadOnly m_Network As New MyNetwork

        Public Shadows ReadOnly Property Network() As MyNetwork
            Get
                Return m_Network
            End Get
        End Property
    End Class

    Friend Class MyNetwork
        Inherits Global.Microsoft.VisualBasic.Devices.Network

        Public Shadows Sub DownloadFile(ByVal address As String, ByVal destinationFileName As String, ByVal userName As String, ByVal password As String, ByVal showUI As Boolean, ByVal connectionTimeout As Integer, ByVal overwrite As Boolean)
            If Not showUI Then
                MyBase.DownloadFile(address, destinationFileName, userName, password, showUI, connectionTimeout, overwrite)
                Exit Sub
            End If
            ' Unlike the Visual Basic runtime, this branch ignores userName, password,
            ' connectionTimeout and overwrite, and has no cancel button; the runtime throws
            ' IOException when the file exists and overwrite is False.
            Dim progress As New Form With {.Text = "正在下载", .ClientSize = New Size(360, 60), .FormBorderStyle = FormBorderStyle.FixedDialog, .ControlBox = False, .StartPosition = FormStartPosition.CenterScreen}
            Dim bar As New ProgressBar With {.Location = New Point(12, 30), .Size = New Size(336, 20)}
            progress.Controls.Add(New Label With {.Text = address, .Location = New Point(12, 8), .AutoSize = True})
            progress.Controls.Add(bar)
            Dim failure As Exception = Nothing
            Dim client As New System.Net.WebClient
            AddHandler client.DownloadProgressChanged, Sub(sender, e) bar.Value = e.ProgressPercentage
            AddHandler client.DownloadFileCompleted, Sub(sender, e)
                                                         failure = e.Error
                                                         progress.Close()
                                                     End Sub
            AddHandler progress.Shown, Sub(sender, e) client.DownloadFileAsync(New Uri(address), destinationFileName)
            progress.ShowDialog()
            client.Dispose()
            If failure IsNot Nothing Then Throw failure
        End Sub
    End Class
End Namespace
