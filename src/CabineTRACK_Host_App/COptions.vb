Imports System.Data.SqlClient

Namespace CabineTRACK_Host_App
''' <summary>
''' The options the Options dialog edits, kept in the settings the program reads: the CabineTRACK
''' database connection in AppConfig's SQLCabineTRACK… settings, from which GetDefaultConnectionString
''' builds the connection the program opens, and the e-mail options in My.Settings' Email_…
''' settings, which EmailSender reads. Save writes both.
''' </summary>
Public Class COptions

    Private Shared ReadOnly s_instance As New COptions()

    Public Shared Function GetInstance() As COptions
        Return s_instance
    End Function

    ''' <summary>
    ''' Built from the SQLCabineTRACK… settings; user and password only without integrated security,
    ''' as GetDefaultConnectionString does. Setting it splits the string into those settings, so
    ''' keys they do not hold are dropped, and a malformed string throws ArgumentException.
    ''' </summary>
    Public Property CabineTRACKDbConnStr As String
        Get
            Dim csb As New SqlConnectionStringBuilder()
            csb.DataSource = If(App.Configuration.SQLCabineTRACKDataSource, "")
            csb.InitialCatalog = If(App.Configuration.SQLCabineTRACKInitialCatalog, "")
            csb.IntegratedSecurity = App.Configuration.SQLCabineTRACKIntegratedSecurity
            If Not csb.IntegratedSecurity Then
                csb.UserID = If(App.Configuration.SQLCabineTRACKUser, "")
                csb.Password = If(App.Configuration.SQLCabineTRACKPassword, "")
            End If
            Return csb.ConnectionString
        End Get
        Set(value As String)
            Dim csb As New SqlConnectionStringBuilder(value)
            App.Configuration.SQLCabineTRACKDataSource = csb.DataSource
            App.Configuration.SQLCabineTRACKInitialCatalog = csb.InitialCatalog
            App.Configuration.SQLCabineTRACKIntegratedSecurity = csb.IntegratedSecurity
            App.Configuration.SQLCabineTRACKUser = csb.UserID
            App.Configuration.SQLCabineTRACKPassword = csb.Password
        End Set
    End Property

    Public Property IsEmailNotificationsEnabled As Boolean
        Get
            Return My.Settings.Email_Enabled
        End Get
        Set(value As Boolean)
            My.Settings.Email_Enabled = value
        End Set
    End Property

    Public Property SMTPServerName As String
        Get
            Return If(My.Settings.Email_SMTPServerName, "")
        End Get
        Set(value As String)
            My.Settings.Email_SMTPServerName = value
        End Set
    End Property

    Public Property FromAddress As String
        Get
            Return If(My.Settings.Email_FromAddress, "")
        End Get
        Set(value As String)
            My.Settings.Email_FromAddress = value
        End Set
    End Property

    Public Property ToAddress As String
        Get
            Return If(My.Settings.Email_ToAddress, "")
        End Get
        Set(value As String)
            My.Settings.Email_ToAddress = value
        End Set
    End Property

    Public Property EmailSubject As String
        Get
            Return If(My.Settings.Email_Subject, "")
        End Get
        Set(value As String)
            My.Settings.Email_Subject = value
        End Set
    End Property

    ''' <summary>
    ''' Writes AppConfig.xml and the user settings file.
    ''' </summary>
    Public Sub Save()
        App.Configuration.Write()
        My.Settings.Save()
    End Sub

End Class
End Namespace
