' Fetches a page's text over HTTP, decoding it with the given encoding. Any exception yields an
' empty string, which the downloader's PageFetched treats as failure.
Imports System.Net
Imports System.IO
Imports System.Text


Public Class Network
    ''' <summary>
    ''' The private constructor leaves only the shared members usable.
    ''' </summary>
    Private Sub New()
    End Sub

    Public Shared Function GetCode(ByVal URL As String, ByVal Encode As Encoding) As String
        Dim HTML As String = ""
        Try
            Dim wrqt As HttpWebRequest = WebRequest.Create(URL)
            Using wrsp As HttpWebResponse = wrqt.GetResponse
                Using sr As New StreamReader(wrsp.GetResponseStream, Encode)
                    HTML = sr.ReadToEnd
                End Using
            End Using
            Return HTML
        Catch ex As Exception
            Return ""
        End Try
    End Function
End Class
