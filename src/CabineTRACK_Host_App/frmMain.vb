Namespace CabineTRACK_Host_App
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Friend WithEvents pnlStationStatus As System.Windows.Forms.Panel
    Friend WithEvents chkKeepWindowOnTop As CheckBox
    Friend WithEvents chkMinimizeToSysTray As CheckBox
    Friend WithEvents ToolTip1 As ToolTip

    ''' <summary>
    ''' VB runs this initializer before the constructor body, so the value read here lasts only
    ''' until New assigns the MinimizeToSysTray setting; the ReadInt call itself still runs on every
    ''' construction.
    ''' </summary>
    Private _minimizeToSysTray As Boolean = Global.App.Singletons.EmbeddedBytes.ReadInt(3936) <> 0
    Private _sysTrayManager As MinToSysTrayMgr
    Private _dbManager As DBManager
    Private _stations As List(Of StationConfig)
    Private _systemManager As SystemManager

    ''' <summary>
    ''' InitializeComponent must come first, since the WithEvents fields are Nothing until it
    ''' creates the controls and hooks their handlers.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _minimizeToSysTray = My.Settings.MinimizeToSysTray
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' When disposing is False the call comes from the finalizer, and other managed objects may
        ' already be finalized, so they are only touched on an explicit Dispose.
        If disposing Then
            ' The container stays Nothing when the designer adds no components that need it, so it
            ' must be checked before disposing.
            If _components IsNot Nothing Then
                _components.Dispose()
            End If
        End If
        ' The base call runs on both paths, and it releases the window handle and the child
        ' controls.
        MyBase.Dispose(disposing)
    End Sub

End Class
End Namespace
