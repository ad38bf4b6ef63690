Option Strict On
Option Explicit On

Imports Microsoft.VisualBasic.ApplicationServices

Namespace App.Holders
Partial Friend Class HostApplication

    Public Sub New()
        MyBase.New(AuthenticationMode.Windows)
        Me.IsSingleInstance = True
        Me.EnableVisualStyles = True
        Me.SaveMySettingsOnExit = False
        ' The application ends when the main form closes, even if other forms remain open.
        Me.ShutDownStyle = ShutdownMode.AfterMainFormCloses
    End Sub
End Class
End Namespace
