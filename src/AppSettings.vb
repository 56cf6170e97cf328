''' <summary>
''' Program-wide version numbers, update text lines and a save folder read from user settings.
''' </summary>
Module AppSettings
    Public Const currentVersion As Long = 81216L
    Public newVersion As Long
    Public updateInfo() As String
    Public SavePath As String = My.Settings.SavePath
End Module
