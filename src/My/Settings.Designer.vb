Option Strict On
Option Explicit On


Namespace My
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "14.0."& _ 
        "0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)
        
        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Data Source=.\SQLExpress;Initial Catalog=CabineTRACK;Integrated Security=True")>  _
        Public Property CabineTRACKSqlConnectionString() As String
            Get
                Return CType(Me("CabineTRACKSqlConnectionString"),String)
            End Get
            Set
                Me("CabineTRACKSqlConnectionString") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property MinimizeToSysTray() As Boolean
            Get
                Return CType(Me("MinimizeToSysTray"),Boolean)
            End Get
            Set
                Me("MinimizeToSysTray") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property Email_Enabled() As Boolean
            Get
                Return CType(Me("Email_Enabled"),Boolean)
            End Get
            Set
                Me("Email_Enabled") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Email_SMTPServerName() As String
            Get
                Return CType(Me("Email_SMTPServerName"),String)
            End Get
            Set
                Me("Email_SMTPServerName") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Email_FromAddress() As String
            Get
                Return CType(Me("Email_FromAddress"),String)
            End Get
            Set
                Me("Email_FromAddress") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Email_ToAddress() As String
            Get
                Return CType(Me("Email_ToAddress"),String)
            End Get
            Set
                Me("Email_ToAddress") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("CabineTRACK Notification")>  _
        Public Property Email_Subject() As String
            Get
                Return CType(Me("Email_Subject"),String)
            End Get
            Set
                Me("Email_Subject") = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.ConnectionString),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Data Source=.\SQLExpress;Initial Catalog=CabineTRACK;Integrated Security=True")>  _
        Public ReadOnly Property CabineTRACKDevConnStr() As String
            Get
                Return CType(Me("CabineTRACKDevConnStr"),String)
            End Get
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("14220")>  _
        Public Property ListenPort() As Integer
            Get
                Return CType(Me("ListenPort"),Integer)
            End Get
            Set
                Me("ListenPort") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property SettingsUpgraded() As Boolean
            Get
                Return CType(Me("SettingsUpgraded"),Boolean)
            End Get
            Set
                Me("SettingsUpgraded") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("2001-01-01")>  _
        Public Property TagActivityBackupLogStopTime() As Date
            Get
                Return CType(Me("TagActivityBackupLogStopTime"),Date)
            End Get
            Set
                Me("TagActivityBackupLogStopTime") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0, 0, 0, 0")>  _
        Public Property Bounds() As Global.System.Drawing.Rectangle
            Get
                Return CType(Me("Bounds"),Global.System.Drawing.Rectangle)
            End Get
            Set
                Me("Bounds") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Normal")>  _
        Public Property WindowState() As Global.System.Windows.Forms.FormWindowState
            Get
                Return CType(Me("WindowState"),Global.System.Windows.Forms.FormWindowState)
            End Get
            Set
                Me("WindowState") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Data Source=sqlserver.example;Initial Catalog=CabineTRACKWork;User Id=<user_id>;Password=<password>")>  _
        Public Property RFIDExportSqlConnectionString() As String
            Get
                Return CType(Me("RFIDExportSqlConnectionString"),String)
            End Get
            Set
                Me("RFIDExportSqlConnectionString") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("2001-01-01")>  _
        Public Property RFIDExportBackupLogStopTime() As Date
            Get
                Return CType(Me("RFIDExportBackupLogStopTime"),Date)
            End Get
            Set
                Me("RFIDExportBackupLogStopTime") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property KeepWindowOnTop() As Boolean
            Get
                Return CType(Me("KeepWindowOnTop"),Boolean)
            End Get
            Set
                Me("KeepWindowOnTop") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Data Source=sqlserver.example;Initial Catalog=CabineTRACKWork;User Id=<user_id>;Password=<password>")>  _
        Public Property SnapshotSrcSqlConnectionString() As String
            Get
                Return CType(Me("SnapshotSrcSqlConnectionString"),String)
            End Get
            Set
                Me("SnapshotSrcSqlConnectionString") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Data Source=.\SQLExpress;Initial Catalog=CALVENEXSnapshot;Integrated Security=True")>  _
        Public Property SnapshotDstSqlConnectionString() As String
            Get
                Return CType(Me("SnapshotDstSqlConnectionString"),String)
            End Get
            Set
                Me("SnapshotDstSqlConnectionString") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("MasterTable,MasterTableXRef,PaintedItemStructure,RFIDItemBase,RFIDReadLocation,RFID"& _ 
            "BadgeNoRights,RFIDKronosBadgeNo,RFIDProcessCode")>  _
        Public Property SnapshotTableNames() As String
            Get
                Return CType(Me("SnapshotTableNames"),String)
            End Get
            Set
                Me("SnapshotTableNames") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property StationViewOrder() As String
            Get
                Return CType(Me("StationViewOrder"),String)
            End Get
            Set
                Me("StationViewOrder") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.My.MySettings
            Get
                Return Global.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
