' Defines the Windows Forms application object that drives startup. Main creates the single
' instance, stores it in s_instance, and hands it with the arguments to Sentinel117. The
' constructor passes embedded values to the base class and applies four more through helper calls.
' When the application runs, the base class calls OnInitialize, then OnStartup (which runs
' InitializeSettings), then OnCreateMainForm. InitializeSettings copies values taken from
' TokenHolder031.Invoke() into CabineTRACK_Host_App.App.Configuration, and splits
' connection-string builders into separate settings.
Namespace App.Singletons
Friend NotInheritable Class MainApplication
    Inherits Global.Microsoft.VisualBasic.ApplicationServices.WindowsFormsApplicationBase

    ''' <summary>
    ''' This field is set only in Main, so Instance returns Nothing until Main has run.
    ''' </summary>
    Private Shared s_instance As MainApplication

    Public Sub New()
        ' The authentication mode is read from embedded data at offset 136.
        MyBase.New(CType(EmbeddedBytes.ReadInt(136), Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode))
        ' These values come from offsets 140 to 152 and are applied before any lifecycle override
        ' runs.
        InstanceHolder0343.Invoke(Me, EmbeddedBytes.ReadInt(140) <> 0)
        InstanceHolder032.Invoke(Me, EmbeddedBytes.ReadInt(144) <> 0)
        Proxy12.Invoke(Me, EmbeddedBytes.ReadInt(148) <> 0)
        InstanceHolder0933.Invoke(Me, CType(EmbeddedBytes.ReadInt(152), Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode))
    End Sub

    ''' <summary>
    ''' The attributes stop the JIT from inlining or optimizing Main. STAThread gives Windows Forms
    ''' the single-threaded apartment it requires.
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining Or System.Runtime.CompilerServices.MethodImplOptions.NoOptimization)>
    <STAThread>
    Public Shared Sub Main(ByVal args As String())
        s_instance = New MainApplication()
        ' s_instance is assigned before this call, so code reached from here can use Instance.
        Sentinel117.Execute(s_instance, args)
    End Sub

    Public Shared ReadOnly Property Instance As MainApplication
        Get
            Return s_instance
        End Get
    End Property

    ''' <summary>
    ''' Does nothing when SingletonHolder135 yields Nothing for the instance.
    ''' </summary>
    Public Shared Sub ActivateMainForm()
        If SingletonHolder135.Execute(s_instance) IsNot Nothing Then
            If InvokeRequiredChecker.Execute(SingletonHolder135.Execute(s_instance)) Then
                ' When InvokeRequiredChecker reports True, a delegate to this same method is
                ' handed to Proxy13 and the method returns. The re-entered call then passes the
                ' check and reaches SingletonHolder109. The returned object is discarded.
                Dim result As Object = Proxy13.Execute(SingletonHolder135.Execute(s_instance), New MethodInvoker(AddressOf ActivateMainForm))
                Return
            End If
            SingletonHolder109.Execute(SingletonHolder135.Execute(s_instance))
        End If
    End Sub

    Public Shared Function IsCurrentStateValid() As Boolean
        ' Compares the value from InstanceHolder033 with the embedded integer at offset 112.
        Return InstanceHolder033.Invoke() = EmbeddedBytes.ReadInt(112)
    End Function

    Protected Overrides Sub OnCreateMainForm()
        ' The base implementation is not called; the value from InstanceHolder144 is passed with
        ' Me to TokenHolder028.
        TokenHolder028.Invoke(Me, InstanceHolder144.Invoke())
    End Sub

    ''' <summary>
    ''' This empty override means no splash screen is created here.
    ''' </summary>
    Protected Overrides Sub OnCreateSplashScreen()
    End Sub

    Protected Overrides Function OnInitialize(commandLineArgs As System.Collections.ObjectModel.ReadOnlyCollection(Of String)) As Boolean
        ' Both calls run before the base OnInitialize.
        Proxy14.Execute(InstanceHolder16.Invoke(), StringTable.ReadString(1741))
        SingletonHolder060.Execute(InstanceHolder112.Invoke(), New IntPtr(EmbeddedBytes.ReadInt(116)))
        Return MyBase.OnInitialize(commandLineArgs)
    End Function

    Protected Overrides Function OnStartup(ByVal eventArgs As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) As Boolean
        ' Settings are initialized before the base OnStartup raises the Startup event. Returning
        ' its result lets a handler cancel startup.
        InitializeSettings()
        Return MyBase.OnStartup(eventArgs)
    End Function

    Protected Sub InitializeSettings()
        ' This block runs only when Proxy16 returns False. All three calls act on the value
        ' returned by TokenHolder031.Invoke().
        If Not Proxy16.Execute(TokenHolder031.Invoke()) Then
            InstanceHolder0873.Execute(TokenHolder031.Invoke())
            Sentinel079.Execute(TokenHolder031.Invoke(), EmbeddedBytes.ReadInt(120) <> 0)
            Sentinel082.Execute(TokenHolder031.Invoke())
        End If
        ' The copy below runs only when InstanceHolder130 returns False for Configuration.
        If Not InstanceHolder130.Execute(CabineTRACK_Host_App.App.Configuration) Then
            SettingsUpgradedBinder.Execute(CabineTRACK_Host_App.App.Configuration, EmbeddedBytes.ReadInt(124) <> 0)
            MinimizeToSysTrayBinder.Execute(CabineTRACK_Host_App.App.Configuration, SharedHolder13.Execute(TokenHolder031.Invoke()))
            InstanceHolder0533.Execute(CabineTRACK_Host_App.App.Configuration, Sentinel065.Execute(TokenHolder031.Invoke()))
            BoundsBinder.Execute(CabineTRACK_Host_App.App.Configuration, InstanceHolder1333.Execute(TokenHolder031.Invoke()))
            WindowStateBinder.Execute(CabineTRACK_Host_App.App.Configuration, Proxy17.Execute(TokenHolder031.Invoke()))
            SingletonHolder086.Execute(CabineTRACK_Host_App.App.Configuration, SingletonHolder137.Execute(TokenHolder031.Invoke()))
            InstanceHolder072.Execute(CabineTRACK_Host_App.App.Configuration, InstanceHolder037.Execute(TokenHolder031.Invoke()))
            SingletonHolder133.Execute(CabineTRACK_Host_App.App.Configuration, Proxy18.Execute(TokenHolder031.Invoke()))
            CabineTrackSourceBinder.Execute(CabineTRACK_Host_App.App.Configuration, Sentinel045.Execute(TokenHolder031.Invoke()))
            ' One builder is reused for four groups. In each group, the same five readers
            ' (SingletonHolder108, SingletonHolderSix, Sentinel107, Sentinel033,
            ' InstanceHolder114) feed a different set of binders.
            Dim csb As SqlClient.SqlConnectionStringBuilder = InstanceHolder136.Invoke(Proxy19.Execute(TokenHolder031.Invoke()))
            CabineTrackCatalogBinder.Execute(CabineTRACK_Host_App.App.Configuration, SingletonHolder108.Execute(csb))
            InstanceHolder1033.Execute(CabineTRACK_Host_App.App.Configuration, SingletonHolderSix.Execute(csb))
            InstanceHolder0323.Execute(CabineTRACK_Host_App.App.Configuration, Sentinel107.Execute(csb))
            SingletonHolder004.Execute(CabineTRACK_Host_App.App.Configuration, Sentinel033.Execute(csb))
            InstanceHolder035.Execute(CabineTRACK_Host_App.App.Configuration, InstanceHolder114.Execute(csb))
            ' Between groups, the builder goes to InstanceHolder0952 and then to
            ' InstanceHolder0912 with the next value. Every binder of a group must run before this
            ' pair, or it would copy the next group's values.
            InstanceHolder0952.Execute(csb)
            InstanceHolder0912.Execute(csb, InstanceHolder082.Execute(TokenHolder031.Invoke()))
            SingletonHolder095.Execute(CabineTRACK_Host_App.App.Configuration, SingletonHolder108.Execute(csb))
            SnapshotDstCatalogBinder.Execute(CabineTRACK_Host_App.App.Configuration, SingletonHolderSix.Execute(csb))
            SnapshotDstSecurityBinder.Execute(CabineTRACK_Host_App.App.Configuration, Sentinel107.Execute(csb))
            SingletonHolder068.Execute(CabineTRACK_Host_App.App.Configuration, Sentinel033.Execute(csb))
            SingletonHolder103.Execute(CabineTRACK_Host_App.App.Configuration, InstanceHolder114.Execute(csb))
            InstanceHolder0952.Execute(csb)
            InstanceHolder0912.Execute(csb, InstanceHolder0922.Execute(TokenHolder031.Invoke()))
            Sentinel042.Execute(CabineTRACK_Host_App.App.Configuration, SingletonHolder108.Execute(csb))
            InstanceHolder054.Execute(CabineTRACK_Host_App.App.Configuration, SingletonHolderSix.Execute(csb))
            SingletonHolder026.Execute(CabineTRACK_Host_App.App.Configuration, Sentinel107.Execute(csb))
            RfidExportUserBinder.Execute(CabineTRACK_Host_App.App.Configuration, Sentinel033.Execute(csb))
            DualHolder060.Execute(CabineTRACK_Host_App.App.Configuration, InstanceHolder114.Execute(csb))
            InstanceHolder0952.Execute(csb)
            InstanceHolder0912.Execute(csb, SharedHolder27.Execute(TokenHolder031.Invoke()))
            InstanceHolder123.Execute(CabineTRACK_Host_App.App.Configuration, SingletonHolder108.Execute(csb))
            SnapshotSrcCatalogBinder.Execute(CabineTRACK_Host_App.App.Configuration, SingletonHolderSix.Execute(csb))
            SingletonHolderTen.Execute(CabineTRACK_Host_App.App.Configuration, Sentinel107.Execute(csb))
            InstanceHolder0143.Execute(CabineTRACK_Host_App.App.Configuration, Sentinel033.Execute(csb))
            SnapshotSrcPasswordBinder.Execute(CabineTRACK_Host_App.App.Configuration, InstanceHolder114.Execute(csb))
            Dim savedFiles As Boolean = ConfigFlagReader.Execute(CabineTRACK_Host_App.App.Configuration)
        End If
    End Sub

    Protected Overrides Function OnUnhandledException(e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) As Boolean
        ' The message text is formatted from string 1758 with a value derived from e through
        ' Sentinel025 and Proxy21. The caption, buttons and icon come from the string table and
        ' embedded offsets 128 and 132.
        MessageBoxPresenter.Invoke(StringFormatter.Invoke(StringTable.ReadString(1758), Proxy21.Execute(Sentinel025.Execute(e))), StringTable.ReadString(1837), CType(EmbeddedBytes.ReadInt(128), MessageBoxButtons), CType(EmbeddedBytes.ReadInt(132), MessageBoxIcon))
        ' Returning the base result leaves the framework to decide what happens after the message
        ' is shown.
        Return MyBase.OnUnhandledException(e)
    End Function

End Class
End Namespace
