Imports System.IO
Imports Westwind.Utilities.Configuration
Imports RenleTro.Logger

Namespace CabineTRACK_Host_App
Public Class App

    ''' <summary>
    ''' Configuration that is exposed application wide
    ''' </summary>
    Public Shared Configuration As AppConfig
    ''' <summary>
    ''' Runs once, before App is first used, so every reader shares one loaded configuration.
    ''' </summary>
    Shared Sub New()
        Configuration = New AppConfig
        Try
            ' *** This is all you need to initialize the provider and configuration data
            Configuration.Initialize()
        Catch ex As Exception
            Dim configFile = CType(Configuration.Provider, ConfigurationFileConfigurationProvider(Of AppConfig)).ConfigurationFile
            Dim configFolder = Path.GetDirectoryName(configFile)
            Dim backupFile = Path.Combine(configFolder, String.Concat("AppConfig", ".backup.", Now.ToString("yyyyMMddHHmmss")))
            ' Moving the unreadable file aside, not deleting it, keeps it for inspection and lets
            ' the second Initialize start fresh.
            File.Move(configFile, backupFile)

            ' Force creation of the config information
            Configuration = New AppConfig
            Configuration.Initialize()

            LogEntry(LogLevel.Information, "Delete settings between versions.", ex)
        End Try
    End Sub
End Class
End Namespace
