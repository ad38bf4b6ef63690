' Stand-in for the maker's RenleTro utility library, written from how the program's files call it.
Imports System.IO

Namespace RenleTro.Utility

    Public NotInheritable Class ArrayEx
        Private Sub New()
        End Sub

        ''' <summary>Appends the items of Source to the end of Destination (which may be Nothing).</summary>
        Public Shared Sub Append(Of T)(Source() As T, ByRef Destination() As T)
            If Destination Is Nothing Then Destination = New T() {}
            If Source Is Nothing OrElse Source.Length = 0 Then Return
            Dim Start As Integer = Destination.Length
            Array.Resize(Destination, Start + Source.Length)
            Array.Copy(Source, 0, Destination, Start, Source.Length)
        End Sub
    End Class

    Public NotInheritable Class Configuration
        Private Sub New()
        End Sub

        ''' <summary>One shared instance of a settings class per process.</summary>
        Public NotInheritable Class AppSettings(Of T As New)
            Private Shared ReadOnly sCurrent As New T

            Private Sub New()
            End Sub

            Public Shared ReadOnly Property Current As T
                Get
                    Return sCurrent
                End Get
            End Property
        End Class
    End Class

    ''' <summary>Folders of the running program.</summary>
    Public Class ApplicationFolderSettings
        ''' <summary>The "Logs" folder beside the program's executable.</summary>
        Public ReadOnly Property LogFolder As String
            Get
                Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Logs")
            End Get
        End Property
    End Class
End Namespace
