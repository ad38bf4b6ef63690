' Holds the host application's persisted settings: window and tray preferences, a listen port, a
' stop time for the RFID export backup log, a station view order, snapshot retention and table
' names, and four groups of SQL Server connection settings. Each setting is a private field behind
' a plain property, paired with a default constant that SetDefaults copies in. The class inherits
' Westwind's AppConfiguration, whose Initialize gets its store through OnCreateDefaultProvider.
' That override points the store at AppConfig.xml in the local data folder and names the
' properties to encrypt. App creates one shared instance and calls Initialize on it, moving the
' file aside and starting over if loading throws.
Imports System.IO
Imports Westwind.Utilities.Configuration
Imports App.Singletons

Namespace CabineTRACK_Host_App
''' <summary>
''' AppConfiguration supplies Initialize and the Provider property; App reads Provider back and
''' casts it to the file provider type created in OnCreateDefaultProvider.
''' </summary>
Public Class AppConfig : Inherits AppConfiguration
    ''' <summary>
    ''' Friend, so it is visible across the assembly but not outside it; it is a fixed catalog name
    ''' separate from every setting, and SetDefaults does not touch it.
    ''' </summary>
    Friend Const CoreCatalogName As String = "CabineTRACKCore"

#Region "Defaults"
    ''' <summary>
    ''' Each cDefault constant is copied by SetDefaults into the backing field of the matching
    ''' setting, so changing a constant affects only instances that run SetDefaults, not values
    ''' already stored in AppConfig.xml.
    ''' </summary>
    Private Const cDefaultVerboseLogging As Boolean = False
    Private Const cDefaultSettingsUpgraded As Boolean = False
    Private Const cDefaultMinimizeToSysTray As Boolean = False
    Private Const cDefaultKeepWindowOnTop As Boolean = False
    ''' <summary>
    ''' Shared ReadOnly because Visual Basic allows Const only for primitive types, strings, dates
    ''' and enums, not for a structure such as Rectangle.
    ''' </summary>
    Private Shared ReadOnly cDefaultWindowBounds As New Rectangle(40, 44, 48, 52)
    Private Const cDefaultWindowState As FormWindowState = FormWindowState.Normal
    Private Const cDefaultListenPort As Integer = 14220
    ''' <summary>
    ''' New Date(1, 1, 1) equals Date.MinValue, which is also what an unassigned Date field holds,
    ''' so this default cannot be told apart from a value that was never set.
    ''' </summary>
    Private Shared ReadOnly cDefaultRFIDExportBackupLogStopTime As New Date(1, 1, 1)
    Private Const cDefaultStationViewOrder As String = ""
    ''' <summary>
    ''' Snapshot rows older than this many days are removed.
    ''' </summary>
    Private Const cDefaultDaysPriorToKeepHistoricalRecords As Integer = 30

    ''' <summary>
    ''' Eight table names joined by commas with no spaces, kept as one string setting rather than as
    ''' a list.
    ''' </summary>
    Private Const cDefaultSnapshotTableNames As String = "MasterTable,MasterTableXRef,PaintedItemStructure,RFIDItemBase,RFIDReadLocation,RFIDBadgeNoRights,RFIDKronosBadgeNo,RFIDProcessCode"

    ''' <summary>
    ''' ".\SQLExpress" is the SQL Server named instance SQLExpress on the local machine; the
    ''' snapshot destination group uses the same default.
    ''' </summary>
    Private Const cDefaultSQLCabineTRACKDataSource As String = ".\SQLExpress"
    Private Const cDefaultSQLCabineTRACKInitialCatalog As String = "CabineTRACK"
    ''' <summary>
    ''' The CabineTRACK and snapshot destination groups default to integrated security with an empty
    ''' user and password, while the RFID export and snapshot source groups default to integrated
    ''' security off with a user name set; each flag and its credentials are stored independently of
    ''' one another.
    ''' </summary>
    Private Const cDefaultSQLCabineTRACKIntegratedSecurity As Boolean = True
    Private Const cDefaultSQLCabineTRACKUser As String = ""
    Private Const cDefaultSQLCabineTRACKPwd As String = ""

    Private Const cDefaultSQLRFIDExportDataSource As String = "dbserver1.example"
    Private Const cDefaultSQLRFIDExportInitialCatalog As String = "CabineTRACKWork"
    Private Const cDefaultSQLRFIDExportIntegratedSecurity As Boolean = False
    Private Const cDefaultSQLRFIDExportUser As String = "CabTrk09"
    Private Const cDefaultSQLRFIDExportPwd As String = "DB_PASSWORD_PLACEHOLDER"

    Private Const cDefaultSQLSnapshotDstDataSource As String = ".\SQLExpress"
    Private Const cDefaultSQLSnapshotDstInitialCatalog As String = "CALVENEXSnapshot"
    Private Const cDefaultSQLSnapshotDstIntegratedSecurity As Boolean = True
    Private Const cDefaultSQLSnapshotDstUser As String = ""
    Private Const cDefaultSQLSnapshotDstPwd As String = ""

    ''' <summary>
    ''' The snapshot source defaults match the RFID export group's server, catalog, user and
    ''' password, so both groups point at one database until one of them is changed.
    ''' </summary>
    Private Const cDefaultSQLSnapshotSrcDataSource As String = "dbserver1.example"
    Private Const cDefaultSQLSnapshotSrcInitialCatalog As String = "CabineTRACKWork"
    Private Const cDefaultSQLSnapshotSrcIntegratedSecurity As Boolean = False
    Private Const cDefaultSQLSnapshotSrcUser As String = "CabTrk09"
    Private Const cDefaultSQLSnapshotSrcPwd As String = "DB_PASSWORD_PLACEHOLDER"
#End Region

#Region "Values"
    ''' <summary>
    ''' Every property in this region is a plain get/set over its field with no checks, so any value
    ''' is stored as given, including Nothing for strings or a negative port or day count. The
    ''' public property names are what the configuration provider writes to and reads from
    ''' AppConfig.xml, so renaming one changes the key its value is saved under.
    ''' </summary>
    Private _VerboseLogging As Boolean
    Public Property VerboseLogging As Boolean
        Get
            Return _VerboseLogging
        End Get
        Set(value As Boolean)
            _VerboseLogging = value
        End Set
    End Property

    Private _SettingsUpgraded As Boolean
    Public Property SettingsUpgraded As Boolean
        Get
            Return _SettingsUpgraded
        End Get
        Set(value As Boolean)
            _SettingsUpgraded = value
        End Set
    End Property

    Private _MinimizeToSysTray As Boolean
    Public Property MinimizeToSysTray As Boolean
        Get
            Return _MinimizeToSysTray
        End Get
        Set(value As Boolean)
            _MinimizeToSysTray = value
        End Set
    End Property

    Private _KeepWindowOnTop As Boolean
    Public Property KeepWindowOnTop As Boolean
        Get
            Return _KeepWindowOnTop
        End Get
        Set(value As Boolean)
            _KeepWindowOnTop = value
        End Set
    End Property

    ''' <summary>
    ''' The default comes from cDefaultWindowBounds, a rectangle at X 40, Y 44 sized 48 by 52, so
    ''' its right edge falls at 40 + 48 = 88 and its bottom at 44 + 52 = 96.
    ''' </summary>
    Private _Bounds As Rectangle
    Public Property Bounds As Rectangle
        Get
            Return _Bounds
        End Get
        Set(value As Rectangle)
            _Bounds = value
        End Set
    End Property

    Private _WindowState As FormWindowState
    Public Property WindowState As FormWindowState
        Get
            Return _WindowState
        End Get
        Set(value As FormWindowState)
            _WindowState = value
        End Set
    End Property

    ''' <summary>
    ''' Held as Integer, so values outside the TCP port range 0 to 65535 are accepted by this
    ''' property.
    ''' </summary>
    Private _ListenPort As Integer
    Public Property ListenPort As Integer
        Get
            Return _ListenPort
        End Get
        Set(value As Integer)
            _ListenPort = value
        End Set
    End Property

    Private _RFIDExportBackupLogStopTime As Date
    Public Property RFIDExportBackupLogStopTime As Date
        Get
            Return _RFIDExportBackupLogStopTime
        End Get
        Set(value As Date)
            _RFIDExportBackupLogStopTime = value
        End Set
    End Property

    Private _StationViewOrder As String
    Public Property StationViewOrder As String
        Get
            Return _StationViewOrder
        End Get
        Set(value As String)
            _StationViewOrder = value
        End Set
    End Property

    Private _DaysPriorToKeepHistoricalRecords As Integer
    Public Property DaysPriorToKeepHistoricalRecords As Integer
        Get
            Return _DaysPriorToKeepHistoricalRecords
        End Get
        Set(value As Integer)
            _DaysPriorToKeepHistoricalRecords = value
        End Set
    End Property

    Private _SnapshotTableNames As String
    Public Property SnapshotTableNames As String
        Get
            Return _SnapshotTableNames
        End Get
        Set(value As String)
            _SnapshotTableNames = value
        End Set
    End Property

    Private _SQLCabineTRACKDataSource As String
    Public Property SQLCabineTRACKDataSource As String
        Get
            Return _SQLCabineTRACKDataSource
        End Get
        Set(value As String)
            _SQLCabineTRACKDataSource = value
        End Set
    End Property

    Private _SQLCabineTRACKInitialCatalog As String
    Public Property SQLCabineTRACKInitialCatalog As String
        Get
            Return _SQLCabineTRACKInitialCatalog
        End Get
        Set(value As String)
            _SQLCabineTRACKInitialCatalog = value
        End Set
    End Property

    Private _SQLCabineTRACKIntegratedSecurity As Boolean
    Public Property SQLCabineTRACKIntegratedSecurity As Boolean
        Get
            Return _SQLCabineTRACKIntegratedSecurity
        End Get
        Set(value As Boolean)
            _SQLCabineTRACKIntegratedSecurity = value
        End Set
    End Property

    Private _SQLCabineTRACKUser As String
    Public Property SQLCabineTRACKUser As String
        Get
            Return _SQLCabineTRACKUser
        End Get
        Set(value As String)
            _SQLCabineTRACKUser = value
        End Set
    End Property

    Private _SQLCabineTRACKPassword As String
    Public Property SQLCabineTRACKPassword As String
        Get
            Return _SQLCabineTRACKPassword
        End Get
        Set(value As String)
            _SQLCabineTRACKPassword = value
        End Set
    End Property
    Private _SQLRFIDExportDataSource As String
    Public Property SQLRFIDExportDataSource As String
        Get
            Return _SQLRFIDExportDataSource
        End Get
        Set(value As String)
            _SQLRFIDExportDataSource = value
        End Set
    End Property
    Private _SQLRFIDExportInitialCatalog As String
    Public Property SQLRFIDExportInitialCatalog As String
        Get
            Return _SQLRFIDExportInitialCatalog
        End Get
        Set(value As String)
            _SQLRFIDExportInitialCatalog = value
        End Set
    End Property
    Private _SQLRFIDExportIntegratedSecurity As Boolean
    Public Property SQLRFIDExportIntegratedSecurity As Boolean
        Get
            Return _SQLRFIDExportIntegratedSecurity
        End Get
        Set(value As Boolean)
            _SQLRFIDExportIntegratedSecurity = value
        End Set
    End Property
    Private _SQLRFIDExportUser As String
    Public Property SQLRFIDExportUser As String
        Get
            Return _SQLRFIDExportUser
        End Get
        Set(value As String)
            _SQLRFIDExportUser = value
        End Set
    End Property
    Private _SQLRFIDExportPassword As String
    Public Property SQLRFIDExportPassword As String
        Get
            Return _SQLRFIDExportPassword
        End Get
        Set(value As String)
            _SQLRFIDExportPassword = value
        End Set
    End Property
    Private _SQLSnapshotDstDataSource As String
    Public Property SQLSnapshotDstDataSource As String
        Get
            Return _SQLSnapshotDstDataSource
        End Get
        Set(value As String)
            _SQLSnapshotDstDataSource = value
        End Set
    End Property
    Private _SQLSnapshotDstInitialCatalog As String
    Public Property SQLSnapshotDstInitialCatalog As String
        Get
            Return _SQLSnapshotDstInitialCatalog
        End Get
        Set(value As String)
            _SQLSnapshotDstInitialCatalog = value
        End Set
    End Property
    Private _SQLSnapshotDstIntegratedSecurity As Boolean
    Public Property SQLSnapshotDstIntegratedSecurity As Boolean
        Get
            Return _SQLSnapshotDstIntegratedSecurity
        End Get
        Set(value As Boolean)
            _SQLSnapshotDstIntegratedSecurity = value
        End Set
    End Property
    Private _SQLSnapshotDstUser As String
    Public Property SQLSnapshotDstUser As String
        Get
            Return _SQLSnapshotDstUser
        End Get
        Set(value As String)
            _SQLSnapshotDstUser = value
        End Set
    End Property
    Private _SQLSnapshotDstPassword As String
    Public Property SQLSnapshotDstPassword As String
        Get
            Return _SQLSnapshotDstPassword
        End Get
        Set(value As String)
            _SQLSnapshotDstPassword = value
        End Set
    End Property
    ''' <summary>
    ''' The property name, spelling included, is the key for this value in the saved file, so
    ''' changing its spelling changes which saved entry is read.
    ''' </summary>
    Private _SQLSnapshotSrcDatasrouce As String
    Public Property SQLSnapshotSrcDatasrouce As String
        Get
            Return _SQLSnapshotSrcDatasrouce
        End Get
        Set(value As String)
            _SQLSnapshotSrcDatasrouce = value
        End Set
    End Property
    Private _SQLSnapshotSrcInitialCatalog As String
    Public Property SQLSnapshotSrcInitialCatalog As String
        Get
            Return _SQLSnapshotSrcInitialCatalog
        End Get
        Set(value As String)
            _SQLSnapshotSrcInitialCatalog = value
        End Set
    End Property
    Private _SQLSnapshotSrcIntegratedSecurity As Boolean
    Public Property SQLSnapshotSrcIntegratedSecurity As Boolean
        Get
            Return _SQLSnapshotSrcIntegratedSecurity
        End Get
        Set(value As Boolean)
            _SQLSnapshotSrcIntegratedSecurity = value
        End Set
    End Property
    Private _SQLSnapshotSrcUser As String
    Public Property SQLSnapshotSrcUser As String
        Get
            Return _SQLSnapshotSrcUser
        End Get
        Set(value As String)
            _SQLSnapshotSrcUser = value
        End Set
    End Property
    Private _SQLSnapshotSrcPassword As String
    Public Property SQLSnapshotSrcPassword As String
        Get
            Return _SQLSnapshotSrcPassword
        End Get
        Set(value As String)
            _SQLSnapshotSrcPassword = value
        End Set
    End Property
#End Region
    ''' <summary>
    ''' Assigns all 31 backing fields directly from their constants, bypassing the property setters.
    ''' Until it runs or values are loaded, string settings are Nothing, numbers are zero, flags are
    ''' False and dates are Date.MinValue.
    ''' </summary>
    Public Sub SetDefaults()
        _VerboseLogging = cDefaultVerboseLogging
        _SettingsUpgraded = cDefaultSettingsUpgraded
        _MinimizeToSysTray = cDefaultMinimizeToSysTray
        _KeepWindowOnTop = cDefaultKeepWindowOnTop
        _Bounds = cDefaultWindowBounds
        _WindowState = cDefaultWindowState
        _ListenPort = cDefaultListenPort
        _RFIDExportBackupLogStopTime = cDefaultRFIDExportBackupLogStopTime
        _StationViewOrder = cDefaultStationViewOrder
        _DaysPriorToKeepHistoricalRecords = cDefaultDaysPriorToKeepHistoricalRecords
        _SnapshotTableNames = cDefaultSnapshotTableNames
        _SQLCabineTRACKDataSource = cDefaultSQLCabineTRACKDataSource
        _SQLCabineTRACKInitialCatalog = cDefaultSQLCabineTRACKInitialCatalog
        _SQLCabineTRACKIntegratedSecurity = cDefaultSQLCabineTRACKIntegratedSecurity
        _SQLCabineTRACKUser = cDefaultSQLCabineTRACKUser
        _SQLCabineTRACKPassword = cDefaultSQLCabineTRACKPwd
        _SQLRFIDExportDataSource = cDefaultSQLRFIDExportDataSource
        _SQLRFIDExportInitialCatalog = cDefaultSQLRFIDExportInitialCatalog
        _SQLRFIDExportIntegratedSecurity = cDefaultSQLRFIDExportIntegratedSecurity
        _SQLRFIDExportUser = cDefaultSQLRFIDExportUser
        _SQLRFIDExportPassword = cDefaultSQLRFIDExportPwd
        _SQLSnapshotDstDataSource = cDefaultSQLSnapshotDstDataSource
        _SQLSnapshotDstInitialCatalog = cDefaultSQLSnapshotDstInitialCatalog
        _SQLSnapshotDstIntegratedSecurity = cDefaultSQLSnapshotDstIntegratedSecurity
        _SQLSnapshotDstUser = cDefaultSQLSnapshotDstUser
        _SQLSnapshotDstPassword = cDefaultSQLSnapshotDstPwd
        _SQLSnapshotSrcDatasrouce = cDefaultSQLSnapshotSrcDataSource
        _SQLSnapshotSrcInitialCatalog = cDefaultSQLSnapshotSrcInitialCatalog
        _SQLSnapshotSrcIntegratedSecurity = cDefaultSQLSnapshotSrcIntegratedSecurity
        _SQLSnapshotSrcUser = cDefaultSQLSnapshotSrcUser
        _SQLSnapshotSrcPassword = cDefaultSQLSnapshotSrcPwd
    End Sub
    ''' <summary>
    ''' Receives the configuration section name and builds the file-backed store for it. The local
    ''' data folder is created first so that the provider has a place to write AppConfig.xml.
    ''' ConnectionStrings.GetLocalDataPath() is called three times, so it must return the same path
    ''' on each call for the created folder to be the one the file lands in.
    ''' </summary>
    Protected Overrides Function OnCreateDefaultProvider(sectionName As String, configData As Object) As IConfigurationProvider
        If Not Directory.Exists(ConnectionStrings.GetLocalDataPath()) Then
            Directory.CreateDirectory(ConnectionStrings.GetLocalDataPath())
        End If
        ' The file path is the data path joined with AppConfig.xml; for example, a data path of
        ' D:\Data gives D:\Data\AppConfig.xml. App moves this same file to
        ' AppConfig.backup.yyyyMMddHHmmss in that folder when loading fails. Properties named in
        ' PropertiesToEncrypt are stored encrypted with EncryptionKey, so the key must stay the
        ' same between runs for saved encrypted values to be read back.
        Dim provider = New ConfigurationFileConfigurationProvider(Of AppConfig) With
            {.ConfigurationSection = sectionName, .ConfigurationFile = Path.Combine(ConnectionStrings.GetLocalDataPath(), "AppConfig.xml"), .PropertiesToEncrypt = "PROPERTIES_TO_ENCRYPT", .EncryptionKey = "ENCRYPTION_KEY_PLACEHOLDER"}

        ' The base class keeps this object as its Provider. App casts that back to
        ' ConfigurationFileConfigurationProvider(Of AppConfig) to find the file, so returning any
        ' other provider type makes that cast throw an InvalidCastException inside App's error
        ' handler.
        Return provider
    End Function
End Class
End Namespace
