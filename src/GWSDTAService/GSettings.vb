''' <summary>
''' Settings holder read at startup by GApplication.Start and GLogMaker.
''' </summary>
Public Class GSettings
    Public logPath As String
    Public logArchives As String
    Public logLevel As LogLevel
    Public logFlow As String
    Public dsn As String
End Class
