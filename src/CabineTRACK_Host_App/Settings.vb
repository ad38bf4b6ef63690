Imports System.IO
Imports App.Singletons

Namespace CabineTRACK_Host_App
''' <summary>
''' Program-wide options that have no place in AppConfig: the exit prompt that frmMain shows and the
''' folders the program needs.
''' </summary>
Public Class Settings

    Public Shared ReadOnly ApplicationGroupFile As New ApplicationGroup()

    Public Class ApplicationGroup
        Public PromptOnAppExit As Boolean = True
        Public PromptDefaultsToExit As Boolean = True
        Public PromptDefaultBtn As MessageBoxButtons = MessageBoxButtons.YesNo
        Public PromptIconType As MessageBoxIcon = MessageBoxIcon.Question

        Public Sub EnsureDirectories()
            Directory.CreateDirectory(ConnectionStrings.GetLocalDataPath())
        End Sub
    End Class

End Class

''' <summary>
''' Display texts of the station lists.
''' </summary>
Public Class DisplayProperties
    Public Const StationAliasFormat As String = "Alias: {0}"
End Class
End Namespace
