Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.ApplicationServices

Namespace App.Holders
Partial Friend NotInheritable Class HostApplication
    Inherits WindowsFormsApplicationBase

    Private Shared default_instance As HostApplication

    <STAThread()> _
    Public Shared Sub Main(args As String())
        Application.EnableVisualStyles()
        ' ShowMainForm needs this assignment first; until then default_instance is Nothing.
        default_instance = New HostApplication()
        default_instance.Run(args)
    End Sub

    ''' <summary>
    '''     Static default instance of the HostApplication class.
    ''' </summary>
    Public Shared ReadOnly Property Current As HostApplication
        Get
            Return default_instance
        End Get
    End Property

    ''' <summary>
    '''     Thread-safe display of the main form.  Callers need not worry about invoking from another thread.
    ''' </summary>
    Public Shared Sub ShowMainForm()
        ' Before the main form exists, this call does nothing.
        If default_instance.MainForm IsNot Nothing Then
            ' From another thread, this method re-runs itself through Invoke, which blocks until
            ' Show has run on the form's thread.
            If default_instance.MainForm.InvokeRequired Then
                'principle of least astonishment 
                default_instance.MainForm.Invoke(New MethodInvoker(AddressOf ShowMainForm))
                Return
            End If
            default_instance.MainForm.Show()
        End If
    End Sub

    Protected Overrides Sub OnCreateMainForm()
        Me.MainForm = New Global.CabineTRACK_Host_App.frmMain()
    End Sub

    ''' <summary>
    ''' Left empty so no splash screen is shown.
    ''' </summary>
    Protected Overrides Sub OnCreateSplashScreen()
    End Sub
End Class
End Namespace
