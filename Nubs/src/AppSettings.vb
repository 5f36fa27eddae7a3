''' <summary>
''' Holds option values as plain public fields with no logic or validation; until assigned, flags
''' read False, NubDistance 0 and ColorizeColor Color.Empty.
''' </summary>
Public Class AppSettings
    Public ColorizeNubs As Boolean
    Public ColorizeColor As Color
    Public HideFromTaskbar As Boolean
    Public FadeWindows As Boolean
    Public LoadOnStartup As Boolean
    Public CheckForUpdates As Boolean
    Public ShowWindowFocus As Boolean
    Public NubsOnTop As Boolean
    Public HideNubIcon As Boolean
    Public NubDistance As Integer
    Public EdgeLeft As Boolean
    Public EdgeRight As Boolean
    Public EdgeTop As Boolean
    Public EdgeBottom As Boolean
End Class
