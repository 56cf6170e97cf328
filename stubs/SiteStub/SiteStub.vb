'本程序是漫画网站和更新服务器的替身（这两个网站在此处无法访问）。
'它在 PORT 端口上监听经 http_proxy 转来的 GET 请求，以文件 ROOT/<主机名>/<路径> 作答，没有此文件时回答 404。
'用法: mono SiteStub.exe ROOT PORT
Imports System.IO
Imports System.Net

''' <summary>
''' Handles requests one at a time and never returns, unescaping each path before the lookup.
''' </summary>
Public Module SiteStub
    Public Sub Main(ByVal args() As String)
        Dim root As String = Path.GetFullPath(args(0))
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://*:" & args(1) & "/")
        listener.Start()
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            Dim file As String = root & "/" & context.Request.Url.Host & Uri.UnescapeDataString(context.Request.Url.AbsolutePath)
            If IO.File.Exists(file) Then
                Dim bytes() As Byte = IO.File.ReadAllBytes(file)
                context.Response.ContentLength64 = bytes.Length
                context.Response.OutputStream.Write(bytes, 0, bytes.Length)
            Else
                context.Response.StatusCode = 404
            End If
            context.Response.Close()
        Loop
    End Sub
End Module
