Namespace App.Singletons
Module ConnectionStrings
    ''' <summary>
    ''' The path is built on the first call only and kept in the Static local, so every later call
    ''' returns the same string even if the settings it came from change.
    ''' </summary>
    Public Function GetLocalDataPath() As String
        Static s_appPath As String = Nothing
        If s_appPath Is Nothing Then
            s_appPath = Proxy02.Invoke(CType(EmbeddedBytes.ReadInt(96), Environment.SpecialFolder))
            ' This segment is appended before the next one, so it becomes the outer folder;
            ' swapping the two lines would change the resulting path.
            s_appPath = InstanceHolder0602.Invoke(s_appPath, InstanceHolder095.Execute(InstanceHolder146.Execute(SingletonHolder003.Execute(SessionContext.Current)), Proxy01.Invoke())) 'Defines the Folder Name
            s_appPath = InstanceHolder0602.Invoke(s_appPath, InstanceHolder095.Execute(Proxy03.Execute(SingletonHolder003.Execute(SessionContext.Current)), Proxy01.Invoke())) 'Defines the Folder Name
        End If
        Return s_appPath
    End Function

    ''' <summary>
    ''' The five configuration values must stay in BuildConnectionString's parameter order: data
    ''' source, catalog, the user-provided flag, user id, password.
    ''' </summary>
    Friend Function GetDefaultConnectionString() As String
        Return (BuildConnectionString(Proxy04.Execute(CabineTRACK_Host_App.App.Configuration), SingletonHolder128.Execute(CabineTRACK_Host_App.App.Configuration), InstanceHolder1112.Execute(CabineTRACK_Host_App.App.Configuration), SingletonHolder104.Execute(CabineTRACK_Host_App.App.Configuration), Sentinel113.Execute(CabineTRACK_Host_App.App.Configuration)))
    End Function

    Friend Function GetReportConnectionString() As String
        Return (BuildConnectionString(Sentinel040.Execute(CabineTRACK_Host_App.App.Configuration), InstanceHolder092.Execute(CabineTRACK_Host_App.App.Configuration), InstanceHolder081.Execute(CabineTRACK_Host_App.App.Configuration), Proxy05.Execute(CabineTRACK_Host_App.App.Configuration), Proxy06.Execute(CabineTRACK_Host_App.App.Configuration)))
    End Function

    Friend Function GetArchiveConnectionString() As String
        Return (BuildConnectionString(Proxy07.Execute(CabineTRACK_Host_App.App.Configuration), Proxy08.Execute(CabineTRACK_Host_App.App.Configuration), InstanceHolder0532.Execute(CabineTRACK_Host_App.App.Configuration), InstanceHolder0562.Execute(CabineTRACK_Host_App.App.Configuration), Sentinel122.Execute(CabineTRACK_Host_App.App.Configuration)))
    End Function

    Friend Function GetBackupConnectionString() As String
        Return (BuildConnectionString(Proxy09.Execute(CabineTRACK_Host_App.App.Configuration), InstanceHolder0973.Execute(CabineTRACK_Host_App.App.Configuration), Sentinel077.Execute(CabineTRACK_Host_App.App.Configuration), InstanceHolder0152.Execute(CabineTRACK_Host_App.App.Configuration), SingletonHolder079.Execute(CabineTRACK_Host_App.App.Configuration)))
    End Function
    Private Function BuildConnectionString(ByVal dataSource As String, ByVal initialCatalog As String, ByVal userProvided As Boolean, ByVal userId As String, ByVal password As String) As String
        ' Initialize the connection builder object with a connection string or with the default.
        Dim csb As SqlClient.SqlConnectionStringBuilder = InstanceHolder09.Invoke()
        ' Set basic connection string properties
        Proxy10.Execute(csb, Proxy03.Execute(SingletonHolder003.Execute(SessionContext.Current)))
        Proxy11.Execute(csb, EmbeddedBytes.ReadInt(100))
        SingletonHolder005.Execute(csb, dataSource)
        Sentinel144.Execute(csb, initialCatalog)
        'Determine integrated security properties - either integratedSecurity and default credentials UNLESS UserProvided
        If userProvided = False Then
            InstanceHolder019.Execute(csb, EmbeddedBytes.ReadInt(104) <> 0)
        Else
            InstanceHolder019.Execute(csb, EmbeddedBytes.ReadInt(108) <> 0)
            SingletonHolder117.Execute(csb, userId) 'Set the User Id and Password.
            InstanceHolder116.Execute(csb, password)
        End If
        Return SharedHolder43.Execute(csb)
    End Function

End Module
End Namespace
