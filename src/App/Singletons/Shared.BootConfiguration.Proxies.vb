Imports CabineTRACK_Host_App

Namespace App.Singletons
''' <summary>
''' The small accessors that ConnectionStrings calls: the program's folder is built from a special
''' folder and the assembly's company and product names, and each connection string from one set of
''' AppConfig's SQL settings. The user-provided flag of a set is the inverse of its integrated
''' security setting.
''' </summary>
Friend NotInheritable Class SessionContext
    Friend Shared ReadOnly Property Current As ApplicationServices.ApplicationBase
        Get
            Return My.Application
        End Get
    End Property
End Class

Friend NotInheritable Class SingletonHolder003
    Friend Shared Function Execute(app As ApplicationServices.ApplicationBase) As ApplicationServices.AssemblyInfo
        Return app.Info
    End Function
End Class

Friend NotInheritable Class InstanceHolder146
    Friend Shared Function Execute(info As ApplicationServices.AssemblyInfo) As String
        Return info.CompanyName
    End Function
End Class

Friend NotInheritable Class Proxy03
    Friend Shared Function Execute(info As ApplicationServices.AssemblyInfo) As String
        Return info.ProductName
    End Function
End Class

Friend NotInheritable Class Proxy02
    Friend Shared Function Invoke(folder As Environment.SpecialFolder) As String
        Return Environment.GetFolderPath(folder)
    End Function
End Class

Friend NotInheritable Class Proxy01
    Friend Shared Function Invoke() As Char()
        Return IO.Path.GetInvalidFileNameChars()
    End Function
End Class

Friend NotInheritable Class InstanceHolder095
    Friend Shared Function Execute(name As String, invalidChars As Char()) As String
        Return String.Join("_", name.Split(invalidChars))
    End Function
End Class

Friend NotInheritable Class InstanceHolder0602
    Friend Shared Function Invoke(path1 As String, path2 As String) As String
        Return IO.Path.Combine(path1, path2)
    End Function
End Class

Friend NotInheritable Class Proxy04
    Friend Shared Function Execute(config As AppConfig) As String
        Return config.SQLCabineTRACKDataSource
    End Function
End Class

Friend NotInheritable Class SingletonHolder128
    Friend Shared Function Execute(config As AppConfig) As String
        Return config.SQLCabineTRACKInitialCatalog
    End Function
End Class

Friend NotInheritable Class SingletonHolder104
    Friend Shared Function Execute(config As AppConfig) As String
        Return config.SQLCabineTRACKUser
    End Function
End Class

Friend NotInheritable Class Sentinel113
    Friend Shared Function Execute(config As AppConfig) As String
        Return config.SQLCabineTRACKPassword
    End Function
End Class

Friend NotInheritable Class Sentinel040
    Friend Shared Function Execute(config As AppConfig) As String
        Return config.SQLRFIDExportDataSource
    End Function
End Class

Friend NotInheritable Class InstanceHolder092
    Friend Shared Function Execute(config As AppConfig) As String
        Return config.SQLRFIDExportInitialCatalog
    End Function
End Class

Friend NotInheritable Class Proxy05
    Friend Shared Function Execute(config As AppConfig) As String
        Return config.SQLRFIDExportUser
    End Function
End Class

Friend NotInheritable Class Proxy06
    Friend Shared Function Execute(config As AppConfig) As String
        Return config.SQLRFIDExportPassword
    End Function
End Class

Friend NotInheritable Class Proxy07
    Friend Shared Function Execute(config As AppConfig) As String
        Return config.SQLSnapshotDstDataSource
    End Function
End Class

Friend NotInheritable Class Proxy08
    Friend Shared Function Execute(config As AppConfig) As String
        Return config.SQLSnapshotDstInitialCatalog
    End Function
End Class

Friend NotInheritable Class InstanceHolder0562
    Friend Shared Function Execute(config As AppConfig) As String
        Return config.SQLSnapshotDstUser
    End Function
End Class

Friend NotInheritable Class Sentinel122
    Friend Shared Function Execute(config As AppConfig) As String
        Return config.SQLSnapshotDstPassword
    End Function
End Class

Friend NotInheritable Class Proxy09
    Friend Shared Function Execute(config As AppConfig) As String
        Return config.SQLSnapshotSrcDatasrouce
    End Function
End Class

Friend NotInheritable Class InstanceHolder0973
    Friend Shared Function Execute(config As AppConfig) As String
        Return config.SQLSnapshotSrcInitialCatalog
    End Function
End Class

Friend NotInheritable Class InstanceHolder0152
    Friend Shared Function Execute(config As AppConfig) As String
        Return config.SQLSnapshotSrcUser
    End Function
End Class

Friend NotInheritable Class SingletonHolder079
    Friend Shared Function Execute(config As AppConfig) As String
        Return config.SQLSnapshotSrcPassword
    End Function
End Class

Friend NotInheritable Class InstanceHolder1112
    Friend Shared Function Execute(config As AppConfig) As Boolean
        Return Not config.SQLCabineTRACKIntegratedSecurity
    End Function
End Class

Friend NotInheritable Class InstanceHolder081
    Friend Shared Function Execute(config As AppConfig) As Boolean
        Return Not config.SQLRFIDExportIntegratedSecurity
    End Function
End Class

Friend NotInheritable Class InstanceHolder0532
    Friend Shared Function Execute(config As AppConfig) As Boolean
        Return Not config.SQLSnapshotDstIntegratedSecurity
    End Function
End Class

Friend NotInheritable Class Sentinel077
    Friend Shared Function Execute(config As AppConfig) As Boolean
        Return Not config.SQLSnapshotSrcIntegratedSecurity
    End Function
End Class

Friend NotInheritable Class InstanceHolder09
    Friend Shared Function Invoke() As SqlClient.SqlConnectionStringBuilder
        Return New SqlClient.SqlConnectionStringBuilder()
    End Function
End Class

Friend NotInheritable Class SharedHolder43
    Friend Shared Function Execute(csb As SqlClient.SqlConnectionStringBuilder) As String
        Return csb.ConnectionString
    End Function
End Class

Friend NotInheritable Class Proxy10
    Friend Shared Sub Execute(csb As SqlClient.SqlConnectionStringBuilder, value As String)
        csb.ApplicationName = value
    End Sub
End Class

Friend NotInheritable Class Proxy11
    Friend Shared Sub Execute(csb As SqlClient.SqlConnectionStringBuilder, value As Integer)
        csb.ConnectTimeout = value
    End Sub
End Class

Friend NotInheritable Class SingletonHolder005
    Friend Shared Sub Execute(csb As SqlClient.SqlConnectionStringBuilder, value As String)
        csb.DataSource = value
    End Sub
End Class

Friend NotInheritable Class Sentinel144
    Friend Shared Sub Execute(csb As SqlClient.SqlConnectionStringBuilder, value As String)
        csb.InitialCatalog = value
    End Sub
End Class

Friend NotInheritable Class InstanceHolder019
    Friend Shared Sub Execute(csb As SqlClient.SqlConnectionStringBuilder, value As Boolean)
        csb.IntegratedSecurity = value
    End Sub
End Class

Friend NotInheritable Class SingletonHolder117
    Friend Shared Sub Execute(csb As SqlClient.SqlConnectionStringBuilder, value As String)
        csb.UserID = value
    End Sub
End Class

Friend NotInheritable Class InstanceHolder116
    Friend Shared Sub Execute(csb As SqlClient.SqlConnectionStringBuilder, value As String)
        csb.Password = value
    End Sub
End Class
End Namespace
