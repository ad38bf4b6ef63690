Option Explicit On

Imports System.Data.SqlClient
Imports System.Runtime.CompilerServices
Imports RenleTro.CabineTRACK
Imports RenleTro.CabineTRACK.AWC
Imports RenleTro.CabineTRACK.CWS

Namespace CabineTRACK_Host_App
Partial Public Class frmOptions

#Region "Fields"

    ''' <summary>
    ''' The tab page currently shown.
    ''' </summary>
    Private _currentTab As TabPage = Nothing

    Private _primaryPath As String

    Private _odbcConnectionString As String

    ''' <summary>
    ''' A generic Form Validator.
    ''' </summary>
    Private _formValidator As RenleTro.Windows.Forms.FormValidator

#End Region

#Region "Constructors"

    ''' <summary>
    ''' InitializeComponent must run first, because until it does every WithEvents control field is
    ''' Nothing and any access to one throws NullReferenceException.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

End Class
End Namespace
