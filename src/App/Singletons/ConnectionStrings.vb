' Builds SQL Server connection strings for four database targets from the application
' configuration, and resolves a per-user data folder path. Each Friend getter reads five settings
' for one target (data source, catalog, integrated-security flag, user, password) and passes them
' to BuildConnectionString, inverting the flag into userProvided. The folder path is computed on
' the first call and cached in a Static local, so later calls return the same string.
Namespace App.Singletons
Module ConnectionStrings
    Public Function GetLocalDataPath() As String
        ' A Static local keeps its value between calls; Nothing means the path has not been
        ' computed yet.
        Static s_appPath As String = Nothing
        If s_appPath Is Nothing Then
            ' The special-folder value is read from embedded data at offset 96 and cast to the
            ' enum.
            s_appPath = Environment.GetFolderPath(CType(EmbeddedBytes.ReadInt(96), Environment.SpecialFolder))
            ' The company folder comes first and the product folder is nested inside it; both
            ' names are sanitized first, so a name such as "A:B" becomes the folder "A_B" on
            ' Windows.
            s_appPath = IO.Path.Combine(s_appPath, ReplaceInvalidChars(My.Application.Info.CompanyName, IO.Path.GetInvalidFileNameChars())) 'Defines the Folder Name
            s_appPath = IO.Path.Combine(s_appPath, ReplaceInvalidChars(My.Application.Info.ProductName, IO.Path.GetInvalidFileNameChars())) 'Defines the Folder Name
        End If
        Return s_appPath
    End Function

    ''' <summary>
    ''' Replaces each character of invalidChars in name with an underscore.
    ''' </summary>
    Private Function ReplaceInvalidChars(ByVal name As String, ByVal invalidChars As Char()) As String
        ' Split keeps empty entries, so each invalid character becomes its own underscore: "A::B"
        ' splits to "A", "", "B" and joins to "A__B". A Nothing name throws here.
        Return String.Join("_", name.Split(invalidChars))
    End Function

    Friend Function GetDefaultConnectionString() As String
        ' With integrated security configured True, userProvided is False, and the stored user and
        ' password are ignored.
        Return (BuildConnectionString(CabineTRACK_Host_App.App.Configuration.SQLCabineTRACKDataSource, CabineTRACK_Host_App.App.Configuration.SQLCabineTRACKInitialCatalog, Not CabineTRACK_Host_App.App.Configuration.SQLCabineTRACKIntegratedSecurity, CabineTRACK_Host_App.App.Configuration.SQLCabineTRACKUser, CabineTRACK_Host_App.App.Configuration.SQLCabineTRACKPassword))
    End Function

    Friend Function GetReportConnectionString() As String
        Return (BuildConnectionString(CabineTRACK_Host_App.App.Configuration.SQLRFIDExportDataSource, CabineTRACK_Host_App.App.Configuration.SQLRFIDExportInitialCatalog, Not CabineTRACK_Host_App.App.Configuration.SQLRFIDExportIntegratedSecurity, CabineTRACK_Host_App.App.Configuration.SQLRFIDExportUser, CabineTRACK_Host_App.App.Configuration.SQLRFIDExportPassword))
    End Function

    Friend Function GetArchiveConnectionString() As String
        Return (BuildConnectionString(CabineTRACK_Host_App.App.Configuration.SQLSnapshotDstDataSource, CabineTRACK_Host_App.App.Configuration.SQLSnapshotDstInitialCatalog, Not CabineTRACK_Host_App.App.Configuration.SQLSnapshotDstIntegratedSecurity, CabineTRACK_Host_App.App.Configuration.SQLSnapshotDstUser, CabineTRACK_Host_App.App.Configuration.SQLSnapshotDstPassword))
    End Function

    Friend Function GetBackupConnectionString() As String
        Return (BuildConnectionString(CabineTRACK_Host_App.App.Configuration.SQLSnapshotSrcDatasrouce, CabineTRACK_Host_App.App.Configuration.SQLSnapshotSrcInitialCatalog, Not CabineTRACK_Host_App.App.Configuration.SQLSnapshotSrcIntegratedSecurity, CabineTRACK_Host_App.App.Configuration.SQLSnapshotSrcUser, CabineTRACK_Host_App.App.Configuration.SQLSnapshotSrcPassword))
    End Function
    ''' <summary>
    ''' A fresh builder is made on each call. The timeout and both integrated-security values come
    ''' from embedded data at offsets 100, 104 and 108.
    ''' </summary>
    Private Function BuildConnectionString(ByVal dataSource As String, ByVal initialCatalog As String, ByVal userProvided As Boolean, ByVal userId As String, ByVal password As String) As String
        ' Initialize the connection builder object with a connection string or with the default.
        Dim csb As New SqlClient.SqlConnectionStringBuilder()
        ' Set basic connection string properties
        csb.ApplicationName = My.Application.Info.ProductName
        csb.ConnectTimeout = EmbeddedBytes.ReadInt(100)
        csb.DataSource = dataSource
        csb.InitialCatalog = initialCatalog
        'Determine integrated security properties - either integratedSecurity and default credentials UNLESS UserProvided
        If userProvided = False Then
            csb.IntegratedSecurity = EmbeddedBytes.ReadInt(104) <> 0
        Else
            csb.IntegratedSecurity = EmbeddedBytes.ReadInt(108) <> 0
            csb.UserID = userId 'Set the User Id and Password.
            csb.Password = password
        End If
        ' The builder serializes only the keywords that were set above.
        Return csb.ConnectionString
    End Function

End Module
End Namespace
