Option Strict On
Option Explicit On

''' <summary>
''' Where the central server is: the program's setting CentralServerURL, the key CentralMain and
''' Ae_MsgL0 read too. Nothing when the setting is missing.
''' </summary>
Public Class ServerInfo
    Public Shared Function GetRemotingServerURL() As String
        Return System.Configuration.ConfigurationManager.AppSettings("CentralServerURL")
    End Function
End Class
