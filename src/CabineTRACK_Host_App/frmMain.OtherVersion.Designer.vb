Namespace CabineTRACK_Host_App
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.StatusLabel_Online = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusLabel_MachineMesssage = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusLabel_Modbus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmMainSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmAWCSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmPWDSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmUseServer = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmListTitles = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmListHeaders = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmLogging = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmNAAP = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewNAAPQueueToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmSendPacket = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmRefreshNAAP = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmNCM = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmSendMachine = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewNCMQueueToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewCPUQueueToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewMailBox2ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmTestVendors = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmCompareEPCs = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmForceNAAPSearch = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewDVCQueueToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmAWC = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmAWCStart = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmAWCClearPoll = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmAWCNADAC = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmAWCNAMAC = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmAWCNADCI = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmAWCNALRA = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmAWCNAPTA = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmAWCNACTA = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmAWCNABRI = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmAWC13D0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmAWCNACEM = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmAWCNATFI = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmAWCNAMED = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmAWCNASTI = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmAWCSTI = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmAWCTestMachine = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmAWC13D5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmAWCNAENB = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmAWC13F9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmAWC13F1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmAWCNAIR = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmPWD = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmPWD4000 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmPWDSLC = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmPWDBoards = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsm5003 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmPWDNAQA = New System.Windows.Forms.ToolStripMenuItem()
        Me.PickupErector2ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmPWD5320 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmPWD9510 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmPWD9000 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmPWDError = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmPWDNADG = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmNAPTX = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmNAEXP = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmNAIMP = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmNAQA = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmNAVER = New System.Windows.Forms.ToolStripMenuItem()
        Me.TagRemovedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmNAINS = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmNATAP = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmNAFLG = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmNADPI = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmEndProgram = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmDispatch = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsm40000 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsm40001 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmNADVC = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsm5006 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmNASET = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmAWC50D0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmNASRC = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsm41000 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsm41001 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmNAREQ = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsm6202 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmNADPO = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsm6203 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmCPUs = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmFLG001 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmFLG002 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmFLG003 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmFLG004 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmFLG005 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmFLG026 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmFLG007 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmFLG018 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmFLG019 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmFLG020 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmFLG021 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmFLG053 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmFLG054 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmFLG052 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmFLG051 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmFLG025 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmFLG056 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmFLG058 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmFLG059 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmFLG024 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmFLG055 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmFLG022 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmINT = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmNADPD = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmNAVCU = New System.Windows.Forms.ToolStripMenuItem()
        Me.lvCurrentTags = New System.Windows.Forms.ListView()
        Me.chPosition = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chBundleID = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chProcessAt = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chWidth = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chThickness = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chStatus = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chEPC = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lvLastTags = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader6 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader7 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.StatusLabel_AWC = New System.Windows.Forms.StatusStrip()
        Me.StatusLabel_LastNAAP = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusLabel_AWCState = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusLabel_PWD = New System.Windows.Forms.StatusStrip()
        Me.StatusLabel_PWDConnection = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusLabel_PWDResult = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.StatusLabel_Time = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusLabel_Version = New System.Windows.Forms.ToolStripStatusLabel()
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me._components)
        Me.cxTagList = New System.Windows.Forms.ContextMenuStrip(Me._components)
        Me.tsmSetAsDupe = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRemoveBundle = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmPrintLabel = New System.Windows.Forms.ToolStripMenuItem()
        Me.debugActionSeperator = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuShowNID = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSpoofScanner = New System.Windows.Forms.ToolStripMenuItem()
        Me.cxSpoofScanner = New System.Windows.Forms.ContextMenuStrip(Me._components)
        Me.tsmSS13D5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmSS13F1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.cxTagInfo = New System.Windows.Forms.ContextMenuStrip(Me._components)
        Me.cxiRemove = New System.Windows.Forms.ToolStripMenuItem()
        Me.cxiPocket = New System.Windows.Forms.ToolStripMenuItem()
        Me.cxPulseFeed = New System.Windows.Forms.ContextMenuStrip(Me._components)
        Me.tsmFPPAC = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmFPSENF = New System.Windows.Forms.ToolStripMenuItem()
        Me.cxLiveTimer = New System.Windows.Forms.ContextMenuStrip(Me._components)
        Me.ResetTimerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.cxPackList = New System.Windows.Forms.ContextMenuStrip(Me._components)
        Me.cxiPlDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.cxiPlRejectBecause = New System.Windows.Forms.ToolStripMenuItem()
        Me.cxstWrongWidth = New System.Windows.Forms.ToolStripMenuItem()
        Me.cxstWrongThickness = New System.Windows.Forms.ToolStripMenuItem()
        Me.cxstOther = New System.Windows.Forms.ToolStripMenuItem()
        Me.cxiPlReject = New System.Windows.Forms.ToolStripMenuItem()
        Me.cxiPlRouteDefault = New System.Windows.Forms.ToolStripMenuItem()
        Me.cxiSpoofRouteDefault = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsm01 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsm02 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmRouting21 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmRouting22 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmRouting31 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmRouting32 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmRouting34 = New System.Windows.Forms.ToolStripMenuItem()
        Me.cxPrintLabel = New System.Windows.Forms.ContextMenuStrip(Me._components)
        Me.tsmPLCurBundle = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmPLs = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmPL1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmPL2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmPL3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmPLDefault = New System.Windows.Forms.ToolStripMenuItem()
        Me.bwTagList = New System.ComponentModel.BackgroundWorker()
        Me.bwPrintLabel = New System.ComponentModel.BackgroundWorker()
        Me.bwPWDSend = New System.ComponentModel.BackgroundWorker()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tmrLiveTimer = New System.Windows.Forms.Timer(Me._components)
        Me.lvPackList = New System.Windows.Forms.ListView()
        Me.chBarcode = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chTime = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chLocation = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chDestination = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.gbTags = New System.Windows.Forms.GroupBox()
        Me.gbQueue = New System.Windows.Forms.GroupBox()
        Me.gbCurrentBundle = New System.Windows.Forms.GroupBox()
        Me.cbLive = New System.Windows.Forms.CheckBox()
        Me.StatusLabel_Middle = New System.Windows.Forms.StatusStrip()
        Me.StatusLabel_FromAWC = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusLabel_Server = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusLabel_ToAWC = New System.Windows.Forms.ToolStripStatusLabel()
        Me.cbLabels = New System.Windows.Forms.ComboBox()
        Me.bwServerSend = New System.ComponentModel.BackgroundWorker()
        Me.gbCommands = New System.Windows.Forms.GroupBox()
        Me.tlpCommands = New System.Windows.Forms.TableLayoutPanel()
        Me.btnNAVCU = New System.Windows.Forms.Button()
        Me.bwNAVCUSend = New System.ComponentModel.BackgroundWorker()
        Me.btnPulseStart = New System.Windows.Forms.Button()
        Me.btnPulseStop = New System.Windows.Forms.Button()
        Me.btnReset = New System.Windows.Forms.Button()
        Me.btnStop = New System.Windows.Forms.Button()
        Me.rbManual = New System.Windows.Forms.RadioButton()
        Me.rbAuto = New System.Windows.Forms.RadioButton()
        Me.btnShutdown = New System.Windows.Forms.Button()
        Me.btnNAADC = New System.Windows.Forms.Button()
        Me.btnNAACKAdd = New System.Windows.Forms.Button()
        Me.btnNAACKRemove = New System.Windows.Forms.Button()
        Me.btnNAGRP = New System.Windows.Forms.Button()
        Me.gbActions = New System.Windows.Forms.GroupBox()
        Me.gbRouting = New System.Windows.Forms.GroupBox()
        Me.tmFEP = New System.Windows.Forms.Timer(Me._components)
        Me.bwFEP = New System.ComponentModel.BackgroundWorker()
        Me.tmITO = New System.Windows.Forms.Timer(Me._components)
        Me.tmr1Reminder = New System.Windows.Forms.Timer(Me._components)
        Me.tmr10Reminder = New System.Windows.Forms.Timer(Me._components)
        Me.tmr30Reminder = New System.Windows.Forms.Timer(Me._components)
        Me.cxBundleSize = New System.Windows.Forms.ContextMenuStrip(Me._components)
        Me.cxPopBtm = New System.Windows.Forms.ToolStripMenuItem()
        Me.cxPopTop = New System.Windows.Forms.ToolStripMenuItem()
        Me.cxPushBtm = New System.Windows.Forms.ToolStripMenuItem()
        Me.cxPushTop = New System.Windows.Forms.ToolStripMenuItem()
        Me.cbTestMode = New System.Windows.Forms.CheckBox()
        Me.cbLabelType = New System.Windows.Forms.CheckBox()
        Me.bwAWCReceive = New System.ComponentModel.BackgroundWorker()
        Me.bwAWCSend = New System.ComponentModel.BackgroundWorker()
        Me.bwSTIReceive = New System.ComponentModel.BackgroundWorker()
        Me.bwSTISend = New System.ComponentModel.BackgroundWorker()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.tsm01A = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsm01B = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmNAGRP = New System.Windows.Forms.ToolStripMenuItem()
        Me.Divider = New System.Windows.Forms.StatusStrip()
        Me.MenuStrip1.SuspendLayout()
        Me.StatusLabel_AWC.SuspendLayout()
        Me.StatusLabel_PWD.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.cxTagList.SuspendLayout()
        Me.cxSpoofScanner.SuspendLayout()
        Me.cxTagInfo.SuspendLayout()
        Me.cxPulseFeed.SuspendLayout()
        Me.cxLiveTimer.SuspendLayout()
        Me.cxPackList.SuspendLayout()
        Me.cxPrintLabel.SuspendLayout()
        Me.gbTags.SuspendLayout()
        Me.gbQueue.SuspendLayout()
        Me.gbCurrentBundle.SuspendLayout()
        Me.StatusLabel_Middle.SuspendLayout()
        Me.gbCommands.SuspendLayout()
        Me.tlpCommands.SuspendLayout()
        Me.gbActions.SuspendLayout()
        Me.cxBundleSize.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Divider.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusLabel_Online
        '
        Me.StatusLabel_Online.BackColor = System.Drawing.Color.OrangeRed
        Me.StatusLabel_Online.ForeColor = System.Drawing.Color.Black
        Me.StatusLabel_Online.Name = "StatusLabel_Online"
        Me.StatusLabel_Online.Size = New System.Drawing.Size(59, 17)
        Me.StatusLabel_Online.Text = "Offline  --"
        '
        'StatusLabel_MachineMesssage
        '
        Me.StatusLabel_MachineMesssage.BackColor = System.Drawing.Color.OrangeRed
        Me.StatusLabel_MachineMesssage.Name = "StatusLabel_MachineMesssage"
        Me.StatusLabel_MachineMesssage.Size = New System.Drawing.Size(257, 17)
        Me.StatusLabel_MachineMesssage.Text = "Current Mode"
        '
        'StatusLabel_Modbus
        '
        Me.StatusLabel_Modbus.BackColor = System.Drawing.Color.OrangeRed
        Me.StatusLabel_Modbus.ForeColor = System.Drawing.Color.Black
        Me.StatusLabel_Modbus.Name = "StatusLabel_Modbus"
        Me.StatusLabel_Modbus.Size = New System.Drawing.Size(73, 17)
        Me.StatusLabel_Modbus.Text = "Modbus  --"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.ViewToolStripMenuItem, Me.tsmNAAP, Me.tsmNCM, Me.tsmCPUs, Me.tsmDispatch, Me.tsmNADPD, Me.tsmNAVCU})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1302, 28)
        Me.MenuStrip1.TabIndex = 5
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SettingsToolStripMenuItem, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(46, 24)
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'SettingsToolStripMenuItem
        '
        Me.SettingsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmMainSettings, Me.tsmAWCSettings, Me.tsmPWDSettings, Me.tsmUseServer})
        Me.SettingsToolStripMenuItem.Name = "SettingsToolStripMenuItem"
        Me.SettingsToolStripMenuItem.Size = New System.Drawing.Size(224, 26)
        Me.SettingsToolStripMenuItem.Text = "Settings"
        '
        'tsmMainSettings
        '
        Me.tsmMainSettings.Name = "tsmMainSettings"
        Me.tsmMainSettings.Size = New System.Drawing.Size(200, 26)
        Me.tsmMainSettings.Text = "Main Settings"
        '
        'tsmAWCSettings
        '
        Me.tsmAWCSettings.Name = "tsmAWCSettings"
        Me.tsmAWCSettings.Size = New System.Drawing.Size(200, 26)
        Me.tsmAWCSettings.Text = "AWC Settings"
        '
        'tsmPWDSettings
        '
        Me.tsmPWDSettings.Name = "tsmPWDSettings"
        Me.tsmPWDSettings.Size = New System.Drawing.Size(200, 26)
        Me.tsmPWDSettings.Text = "PWD Settings"
        '
        'tsmUseServer
        '
        Me.tsmUseServer.Name = "tsmUseServer"
        Me.tsmUseServer.Size = New System.Drawing.Size(200, 26)
        Me.tsmUseServer.Text = "Use Server"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(224, 26)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'ViewToolStripMenuItem
        '
        Me.ViewToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmListTitles, Me.tsmListHeaders, Me.tsmLogging})
        Me.ViewToolStripMenuItem.Name = "ViewToolStripMenuItem"
        Me.ViewToolStripMenuItem.Size = New System.Drawing.Size(53, 24)
        Me.ViewToolStripMenuItem.Text = "&View"
        '
        'tsmListTitles
        '
        Me.tsmListTitles.Name = "tsmListTitles"
        Me.tsmListTitles.Size = New System.Drawing.Size(216, 26)
        Me.tsmListTitles.Text = "List Titles"
        '
        'tsmListHeaders
        '
        Me.tsmListHeaders.Name = "tsmListHeaders"
        Me.tsmListHeaders.Size = New System.Drawing.Size(216, 26)
        Me.tsmListHeaders.Text = "List Headers"
        '
        'tsmLogging
        '
        Me.tsmLogging.Name = "tsmLogging"
        Me.tsmLogging.Size = New System.Drawing.Size(216, 26)
        Me.tsmLogging.Text = "Logging Screens"
        '
        'tsmNAAP
        '
        Me.tsmNAAP.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ViewNAAPQueueToolStripMenuItem, Me.tsmSendPacket, Me.tsmRefreshNAAP})
        Me.tsmNAAP.Name = "tsmNAAP"
        Me.tsmNAAP.Size = New System.Drawing.Size(55, 24)
        Me.tsmNAAP.Text = "NAAP"
        '
        'ViewNAAPQueueToolStripMenuItem
        '
        Me.ViewNAAPQueueToolStripMenuItem.Name = "ViewNAAPQueueToolStripMenuItem"
        Me.ViewNAAPQueueToolStripMenuItem.Size = New System.Drawing.Size(222, 26)
        Me.ViewNAAPQueueToolStripMenuItem.Text = "View NAAP Queue"
        '
        'tsmSendPacket
        '
        Me.tsmSendPacket.Name = "tsmSendPacket"
        Me.tsmSendPacket.Size = New System.Drawing.Size(222, 26)
        Me.tsmSendPacket.Text = "Send Packet"
        '
        'tsmRefreshNAAP
        '
        Me.tsmRefreshNAAP.Name = "tsmRefreshNAAP"
        Me.tsmRefreshNAAP.Size = New System.Drawing.Size(222, 26)
        Me.tsmRefreshNAAP.Text = "Refresh NAAP"
        '
        'tsmNCM
        '
        Me.tsmNCM.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmSendMachine, Me.ViewNCMQueueToolStripMenuItem, Me.ViewCPUQueueToolStripMenuItem, Me.ViewMailBox2ToolStripMenuItem, Me.tsmTestVendors, Me.tsmCompareEPCs, Me.tsmForceNAAPSearch, Me.ViewDVCQueueToolStripMenuItem})
        Me.tsmNCM.Name = "tsmNCM"
        Me.tsmNCM.Size = New System.Drawing.Size(51, 24)
        Me.tsmNCM.Text = "NCM"
        '
        'tsmSendMachine
        '
        Me.tsmSendMachine.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmAWC, Me.tsmPWD})
        Me.tsmSendMachine.Name = "tsmSendMachine"
        Me.tsmSendMachine.Size = New System.Drawing.Size(283, 26)
        Me.tsmSendMachine.Text = "Send Machine"
        '
        'ViewNCMQueueToolStripMenuItem
        '
        Me.ViewNCMQueueToolStripMenuItem.Name = "ViewNCMQueueToolStripMenuItem"
        Me.ViewNCMQueueToolStripMenuItem.Size = New System.Drawing.Size(283, 26)
        Me.ViewNCMQueueToolStripMenuItem.Text = "View AWC Queue"
        '
        'ViewCPUQueueToolStripMenuItem
        '
        Me.ViewCPUQueueToolStripMenuItem.Name = "ViewCPUQueueToolStripMenuItem"
        Me.ViewCPUQueueToolStripMenuItem.Size = New System.Drawing.Size(283, 26)
        Me.ViewCPUQueueToolStripMenuItem.Text = "View CPU Queue"
        '
        'ViewMailBox2ToolStripMenuItem
        '
        Me.ViewMailBox2ToolStripMenuItem.Name = "ViewMailBox2ToolStripMenuItem"
        Me.ViewMailBox2ToolStripMenuItem.Size = New System.Drawing.Size(283, 26)
        Me.ViewMailBox2ToolStripMenuItem.Text = "View MailBox2 Queue"
        '
        'tsmTestVendors
        '
        Me.tsmTestVendors.Name = "tsmTestVendors"
        Me.tsmTestVendors.Size = New System.Drawing.Size(283, 26)
        Me.tsmTestVendors.Text = "Test Vendors"
        '
        'tsmCompareEPCs
        '
        Me.tsmCompareEPCs.Name = "tsmCompareEPCs"
        Me.tsmCompareEPCs.Size = New System.Drawing.Size(283, 26)
        Me.tsmCompareEPCs.Text = "Compare EPCs"
        '
        'tsmForceNAAPSearch
        '
        Me.tsmForceNAAPSearch.Name = "tsmForceNAAPSearch"
        Me.tsmForceNAAPSearch.Size = New System.Drawing.Size(283, 26)
        Me.tsmForceNAAPSearch.Text = "Force NAAP Search"
        '
        'ViewDVCQueueToolStripMenuItem
        '
        Me.ViewDVCQueueToolStripMenuItem.Name = "ViewDVCQueueToolStripMenuItem"
        Me.ViewDVCQueueToolStripMenuItem.Size = New System.Drawing.Size(283, 26)
        Me.ViewDVCQueueToolStripMenuItem.Text = "View DVC Queue"
        '
        'tsmAWC
        '
        Me.tsmAWC.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmAWCStart, Me.tsmAWCClearPoll, Me.tsmAWCNADAC, Me.tsmAWCNAMAC, Me.tsmAWCNADCI, Me.tsmAWCNALRA, Me.tsmAWCNAPTA, Me.tsmAWCNACTA, Me.tsmAWCNABRI, Me.tsmAWC13D0, Me.tsmAWCNACEM, Me.tsmAWCNATFI, Me.tsmAWCNAMED, Me.tsmAWCNASTI, Me.tsmAWCSTI, Me.tsmAWCTestMachine, Me.tsmAWC13D5, Me.tsmAWCNAENB, Me.tsmAWC13F9, Me.tsmAWC13F1, Me.tsmAWCNAIR})
        Me.tsmAWC.Name = "tsmAWC"
        Me.tsmAWC.Size = New System.Drawing.Size(163, 26)
        Me.tsmAWC.Text = "AWC"
        '
        'tsmAWCStart
        '
        Me.tsmAWCStart.Name = "tsmAWCStart"
        Me.tsmAWCStart.Size = New System.Drawing.Size(180, 26)
        Me.tsmAWCStart.Text = "Start"
        '
        'tsmAWCClearPoll
        '
        Me.tsmAWCClearPoll.Name = "tsmAWCClearPoll"
        Me.tsmAWCClearPoll.Size = New System.Drawing.Size(180, 26)
        Me.tsmAWCClearPoll.Text = "Clear/Poll"
        '
        'tsmAWCNADAC
        '
        Me.tsmAWCNADAC.Name = "tsmAWCNADAC"
        Me.tsmAWCNADAC.Size = New System.Drawing.Size(180, 26)
        Me.tsmAWCNADAC.Text = "NADAC"
        '
        'tsmAWCNAMAC
        '
        Me.tsmAWCNAMAC.Name = "tsmAWCNAMAC"
        Me.tsmAWCNAMAC.Size = New System.Drawing.Size(180, 26)
        Me.tsmAWCNAMAC.Text = "NAMAC"
        '
        'tsmAWCNADCI
        '
        Me.tsmAWCNADCI.Name = "tsmAWCNADCI"
        Me.tsmAWCNADCI.Size = New System.Drawing.Size(180, 26)
        Me.tsmAWCNADCI.Text = "NADCI"
        '
        'tsmAWCNALRA
        '
        Me.tsmAWCNALRA.Name = "tsmAWCNALRA"
        Me.tsmAWCNALRA.Size = New System.Drawing.Size(180, 26)
        Me.tsmAWCNALRA.Text = "NALRA"
        '
        'tsmAWCNAPTA
        '
        Me.tsmAWCNAPTA.Name = "tsmAWCNAPTA"
        Me.tsmAWCNAPTA.Size = New System.Drawing.Size(180, 26)
        Me.tsmAWCNAPTA.Text = "NAPTA"
        '
        'tsmAWCNACTA
        '
        Me.tsmAWCNACTA.Name = "tsmAWCNACTA"
        Me.tsmAWCNACTA.Size = New System.Drawing.Size(180, 26)
        Me.tsmAWCNACTA.Text = "NACTA"
        '
        'tsmAWCNABRI
        '
        Me.tsmAWCNABRI.Name = "tsmAWCNABRI"
        Me.tsmAWCNABRI.Size = New System.Drawing.Size(180, 26)
        Me.tsmAWCNABRI.Text = "NABRI"
        '
        'tsmAWC13D0
        '
        Me.tsmAWC13D0.Name = "tsmAWC13D0"
        Me.tsmAWC13D0.Size = New System.Drawing.Size(180, 26)
        Me.tsmAWC13D0.Text = "13D0"
        '
        'tsmAWCNACEM
        '
        Me.tsmAWCNACEM.Name = "tsmAWCNACEM"
        Me.tsmAWCNACEM.Size = New System.Drawing.Size(180, 26)
        Me.tsmAWCNACEM.Text = "NACEM"
        '
        'tsmAWCNATFI
        '
        Me.tsmAWCNATFI.Name = "tsmAWCNATFI"
        Me.tsmAWCNATFI.Size = New System.Drawing.Size(180, 26)
        Me.tsmAWCNATFI.Text = "NATFI"
        '
        'tsmAWCNAMED
        '
        Me.tsmAWCNAMED.Name = "tsmAWCNAMED"
        Me.tsmAWCNAMED.Size = New System.Drawing.Size(180, 26)
        Me.tsmAWCNAMED.Text = "NAMED"
        '
        'tsmAWCNASTI
        '
        Me.tsmAWCNASTI.Name = "tsmAWCNASTI"
        Me.tsmAWCNASTI.Size = New System.Drawing.Size(180, 26)
        Me.tsmAWCNASTI.Text = "NASTI"
        '
        'tsmAWCSTI
        '
        Me.tsmAWCSTI.Name = "tsmAWCSTI"
        Me.tsmAWCSTI.Size = New System.Drawing.Size(180, 26)
        Me.tsmAWCSTI.Text = "STI"
        '
        'tsmAWCTestMachine
        '
        Me.tsmAWCTestMachine.Name = "tsmAWCTestMachine"
        Me.tsmAWCTestMachine.Size = New System.Drawing.Size(180, 26)
        Me.tsmAWCTestMachine.Text = "13CC"
        '
        'tsmAWC13D5
        '
        Me.tsmAWC13D5.Name = "tsmAWC13D5"
        Me.tsmAWC13D5.Size = New System.Drawing.Size(180, 26)
        Me.tsmAWC13D5.Text = "13D5"
        '
        'tsmAWCNAENB
        '
        Me.tsmAWCNAENB.Name = "tsmAWCNAENB"
        Me.tsmAWCNAENB.Size = New System.Drawing.Size(180, 26)
        Me.tsmAWCNAENB.Text = "NAENB"
        '
        'tsmAWC13F9
        '
        Me.tsmAWC13F9.Name = "tsmAWC13F9"
        Me.tsmAWC13F9.Size = New System.Drawing.Size(180, 26)
        Me.tsmAWC13F9.Text = "13F9"
        '
        'tsmAWC13F1
        '
        Me.tsmAWC13F1.Name = "tsmAWC13F1"
        Me.tsmAWC13F1.Size = New System.Drawing.Size(180, 26)
        Me.tsmAWC13F1.Text = "13F1"
        '
        'tsmAWCNAIR
        '
        Me.tsmAWCNAIR.Name = "tsmAWCNAIR"
        Me.tsmAWCNAIR.Size = New System.Drawing.Size(180, 26)
        Me.tsmAWCNAIR.Text = "NAIR"
        '
        'tsmPWD
        '
        Me.tsmPWD.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmPWD4000, Me.tsmPWDSLC, Me.tsmPWDBoards, Me.tsmPWDNAQA, Me.PickupErector2ToolStripMenuItem, Me.tsmPWD5320, Me.tsmPWD9510, Me.tsmPWD9000, Me.tsmPWDError, Me.tsmPWDNADG})
        Me.tsmPWD.Name = "tsmPWD"
        Me.tsmPWD.Size = New System.Drawing.Size(163, 26)
        Me.tsmPWD.Text = "PWD"
        '
        'tsmPWD4000
        '
        Me.tsmPWD4000.Name = "tsmPWD4000"
        Me.tsmPWD4000.Size = New System.Drawing.Size(202, 26)
        Me.tsmPWD4000.Text = "4000"
        '
        'tsmPWDSLC
        '
        Me.tsmPWDSLC.Name = "tsmPWDSLC"
        Me.tsmPWDSLC.Size = New System.Drawing.Size(202, 26)
        Me.tsmPWDSLC.Text = "SLC"
        '
        'tsmPWDBoards
        '
        Me.tsmPWDBoards.Name = "tsmPWDBoards"
        Me.tsmPWDBoards.Size = New System.Drawing.Size(202, 26)
        Me.tsmPWDBoards.Text = "Splice/Prep"
        '
        'tsm5003
        '
        Me.tsm5003.Name = "tsm5003"
        Me.tsm5003.Size = New System.Drawing.Size(200, 22)
        Me.tsm5003.Text = "5003"
        '
        'tsmPWDNAQA
        '
        Me.tsmPWDNAQA.Name = "tsmPWDNAQA"
        Me.tsmPWDNAQA.Size = New System.Drawing.Size(202, 26)
        Me.tsmPWDNAQA.Text = "Re-Check"
        '
        'PickupErector2ToolStripMenuItem
        '
        Me.PickupErector2ToolStripMenuItem.Name = "PickupErector2ToolStripMenuItem"
        Me.PickupErector2ToolStripMenuItem.Size = New System.Drawing.Size(202, 26)
        Me.PickupErector2ToolStripMenuItem.Text = "Pickup/Erector"
        '
        'tsmPWD5320
        '
        Me.tsmPWD5320.Name = "tsmPWD5320"
        Me.tsmPWD5320.Size = New System.Drawing.Size(202, 26)
        Me.tsmPWD5320.Text = "Ring Splice"
        '
        'tsmPWD9510
        '
        Me.tsmPWD9510.Name = "tsmPWD9510"
        Me.tsmPWD9510.Size = New System.Drawing.Size(202, 26)
        Me.tsmPWD9510.Text = "9510"
        '
        'tsmPWD9000
        '
        Me.tsmPWD9000.Name = "tsmPWD9000"
        Me.tsmPWD9000.Size = New System.Drawing.Size(202, 26)
        Me.tsmPWD9000.Text = "9000"
        '
        'tsmPWDError
        '
        Me.tsmPWDError.Name = "tsmPWDError"
        Me.tsmPWDError.Size = New System.Drawing.Size(202, 26)
        Me.tsmPWDError.Text = "Error"
        '
        'tsmPWDNADG
        '
        Me.tsmPWDNADG.Name = "tsmPWDNADG"
        Me.tsmPWDNADG.Size = New System.Drawing.Size(202, 26)
        Me.tsmPWDNADG.Text = "NADG"
        '
        'tsmNAPTX
        '
        Me.tsmNAPTX.Name = "tsmNAPTX"
        Me.tsmNAPTX.Size = New System.Drawing.Size(32, 19)
        '
        'tsmNAEXP
        '
        Me.tsmNAEXP.Name = "tsmNAEXP"
        Me.tsmNAEXP.Size = New System.Drawing.Size(32, 19)
        '
        'tsmNAIMP
        '
        Me.tsmNAIMP.Name = "tsmNAIMP"
        Me.tsmNAIMP.Size = New System.Drawing.Size(32, 19)
        '
        'tsmNAQA
        '
        Me.tsmNAQA.Name = "tsmNAQA"
        Me.tsmNAQA.Size = New System.Drawing.Size(32, 19)
        '
        'tsmNAVER
        '
        Me.tsmNAVER.Name = "tsmNAVER"
        Me.tsmNAVER.Size = New System.Drawing.Size(32, 19)
        '
        'TagRemovedToolStripMenuItem
        '
        Me.TagRemovedToolStripMenuItem.Name = "TagRemovedToolStripMenuItem"
        Me.TagRemovedToolStripMenuItem.Size = New System.Drawing.Size(32, 19)
        '
        'tsmNAINS
        '
        Me.tsmNAINS.Name = "tsmNAINS"
        Me.tsmNAINS.Size = New System.Drawing.Size(32, 19)
        '
        'tsmNATAP
        '
        Me.tsmNATAP.Name = "tsmNATAP"
        Me.tsmNATAP.Size = New System.Drawing.Size(32, 19)
        '
        'tsmNAFLG
        '
        Me.tsmNAFLG.Name = "tsmNAFLG"
        Me.tsmNAFLG.Size = New System.Drawing.Size(32, 19)
        '
        'tsmNADPI
        '
        Me.tsmNADPI.Name = "tsmNADPI"
        Me.tsmNADPI.Size = New System.Drawing.Size(32, 19)
        '
        'tsmEndProgram
        '
        Me.tsmEndProgram.Name = "tsmEndProgram"
        Me.tsmEndProgram.Size = New System.Drawing.Size(32, 19)
        '
        'tsmDispatch
        '
        Me.tsmDispatch.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsm40000, Me.tsm40001, Me.tsmNADVC, Me.tsmNASET, Me.tsmNASRC, Me.tsm41000, Me.tsm41001, Me.tsmNAREQ, Me.tsmNADPO, Me.tsm6203})
        Me.tsmDispatch.Name = "tsmDispatch"
        Me.tsmDispatch.Size = New System.Drawing.Size(85, 24)
        Me.tsmDispatch.Text = "Dispatch"
        '
        'tsm40000
        '
        Me.tsm40000.Name = "tsm40000"
        Me.tsm40000.Size = New System.Drawing.Size(194, 26)
        Me.tsm40000.Text = "40000"
        '
        'tsm40001
        '
        Me.tsm40001.Name = "tsm40001"
        Me.tsm40001.Size = New System.Drawing.Size(194, 26)
        Me.tsm40001.Text = "40001"
        '
        'tsmNADVC
        '
        Me.tsmNADVC.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsm5006})
        Me.tsmNADVC.Name = "tsmNADVC"
        Me.tsmNADVC.Size = New System.Drawing.Size(194, 26)
        Me.tsmNADVC.Text = "NADVC"
        '
        'tsm5006
        '
        Me.tsm5006.Name = "tsm5006"
        Me.tsm5006.Size = New System.Drawing.Size(116, 26)
        Me.tsm5006.Text = "5006"
        '
        'tsmNASET
        '
        Me.tsmNASET.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmAWC50D0})
        Me.tsmNASET.Name = "tsmNASET"
        Me.tsmNASET.Size = New System.Drawing.Size(194, 26)
        Me.tsmNASET.Text = "NASET"
        '
        'tsmAWC50D0
        '
        Me.tsmAWC50D0.Name = "tsmAWC50D0"
        Me.tsmAWC50D0.Size = New System.Drawing.Size(180, 26)
        Me.tsmAWC50D0.Text = "50D0"
        '
        'tsmNASRC
        '
        Me.tsmNASRC.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsm41000, Me.tsm41001})
        Me.tsmNASRC.Name = "tsmNASRC"
        Me.tsmNASRC.Size = New System.Drawing.Size(194, 26)
        Me.tsmNASRC.Text = "NASRC"
        '
        'tsm41000
        '
        Me.tsm41000.Name = "tsm41000"
        Me.tsm41000.Size = New System.Drawing.Size(120, 26)
        Me.tsm41000.Text = "41000"
        '
        'tsm41001
        '
        Me.tsm41001.Name = "tsm41001"
        Me.tsm41001.Size = New System.Drawing.Size(120, 26)
        Me.tsm41001.Text = "41001"
        '
        'tsmNAREQ
        '
        Me.tsmNAREQ.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsm6202})
        Me.tsmNAREQ.Name = "tsmNAREQ"
        Me.tsmNAREQ.Size = New System.Drawing.Size(194, 26)
        Me.tsmNAREQ.Text = "NAREQ"
        '
        'tsm6202
        '
        Me.tsm6202.Name = "tsm6202"
        Me.tsm6202.Size = New System.Drawing.Size(116, 26)
        Me.tsm6202.Text = "6202"
        '
        'tsmNADPO
        '
        Me.tsmNADPO.Name = "tsmNADPO"
        Me.tsmNADPO.Size = New System.Drawing.Size(194, 26)
        Me.tsmNADPO.Text = "NADPO"
        '
        'tsm6203
        '
        Me.tsm6203.Name = "tsm6203"
        Me.tsm6203.Size = New System.Drawing.Size(194, 26)
        Me.tsm6203.Text = "6203"
        '
        'tsmCPUs
        '
        Me.tsmCPUs.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmFLG001, Me.tsmFLG002, Me.tsmFLG003, Me.tsmFLG004, Me.tsmFLG005, Me.tsmFLG026, Me.tsmFLG007, Me.tsmFLG018, Me.tsmFLG019, Me.tsmFLG020, Me.tsmFLG021, Me.tsmFLG053, Me.tsmFLG054, Me.tsmFLG052, Me.tsmFLG051, Me.tsmFLG025, Me.tsmFLG056, Me.tsmFLG058, Me.tsmFLG059, Me.tsmFLG024, Me.tsmFLG055, Me.tsmFLG022, Me.tsmINT})
        Me.tsmCPUs.Name = "tsmCPUs"
        Me.tsmCPUs.Size = New System.Drawing.Size(64, 24)
        Me.tsmCPUs.Text = "CPUs"
        '
        'tsmFLG001
        '
        Me.tsmFLG001.Name = "tsmFLG001"
        Me.tsmFLG001.Size = New System.Drawing.Size(158, 26)
        Me.tsmFLG001.Text = "FLG001"
        '
        'tsmFLG002
        '
        Me.tsmFLG002.Name = "tsmFLG002"
        Me.tsmFLG002.Size = New System.Drawing.Size(158, 26)
        Me.tsmFLG002.Text = "FLG002"
        '
        'tsmFLG003
        '
        Me.tsmFLG003.Name = "tsmFLG003"
        Me.tsmFLG003.Size = New System.Drawing.Size(158, 26)
        Me.tsmFLG003.Text = "FLG003"
        '
        'tsmFLG004
        '
        Me.tsmFLG004.Name = "tsmFLG004"
        Me.tsmFLG004.Size = New System.Drawing.Size(158, 26)
        Me.tsmFLG004.Text = "FLG004"
        '
        'tsmFLG005
        '
        Me.tsmFLG005.Name = "tsmFLG005"
        Me.tsmFLG005.Size = New System.Drawing.Size(158, 26)
        Me.tsmFLG005.Text = "FLG005"
        '
        'tsmFLG026
        '
        Me.tsmFLG026.Name = "tsmFLG026"
        Me.tsmFLG026.Size = New System.Drawing.Size(158, 26)
        Me.tsmFLG026.Text = "FLG026"
        '
        'tsmFLG007
        '
        Me.tsmFLG007.Name = "tsmFLG007"
        Me.tsmFLG007.Size = New System.Drawing.Size(158, 26)
        Me.tsmFLG007.Text = "FLG007"
        '
        'tsmFLG018
        '
        Me.tsmFLG018.Name = "tsmFLG018"
        Me.tsmFLG018.Size = New System.Drawing.Size(158, 26)
        Me.tsmFLG018.Text = "FLG018"
        '
        'tsmFLG019
        '
        Me.tsmFLG019.Name = "tsmFLG019"
        Me.tsmFLG019.Size = New System.Drawing.Size(158, 26)
        Me.tsmFLG019.Text = "FLG019"
        '
        'tsmFLG020
        '
        Me.tsmFLG020.Name = "tsmFLG020"
        Me.tsmFLG020.Size = New System.Drawing.Size(158, 26)
        Me.tsmFLG020.Text = "FLG020"
        '
        'tsmFLG021
        '
        Me.tsmFLG021.Name = "tsmFLG021"
        Me.tsmFLG021.Size = New System.Drawing.Size(158, 26)
        Me.tsmFLG021.Text = "FLG021"
        '
        'tsmFLG053
        '
        Me.tsmFLG053.Name = "tsmFLG053"
        Me.tsmFLG053.Size = New System.Drawing.Size(158, 26)
        Me.tsmFLG053.Text = "FLG053"
        '
        'tsmFLG054
        '
        Me.tsmFLG054.Name = "tsmFLG054"
        Me.tsmFLG054.Size = New System.Drawing.Size(158, 26)
        Me.tsmFLG054.Text = "FLG054"
        '
        'tsmFLG052
        '
        Me.tsmFLG052.Name = "tsmFLG052"
        Me.tsmFLG052.Size = New System.Drawing.Size(158, 26)
        Me.tsmFLG052.Text = "FLG052"
        '
        'tsmFLG051
        '
        Me.tsmFLG051.Name = "tsmFLG051"
        Me.tsmFLG051.Size = New System.Drawing.Size(158, 26)
        Me.tsmFLG051.Text = "FLG051"
        '
        'tsmFLG025
        '
        Me.tsmFLG025.Name = "tsmFLG025"
        Me.tsmFLG025.Size = New System.Drawing.Size(158, 26)
        Me.tsmFLG025.Text = "FLG025"
        '
        'tsmFLG056
        '
        Me.tsmFLG056.Name = "tsmFLG056"
        Me.tsmFLG056.Size = New System.Drawing.Size(158, 26)
        Me.tsmFLG056.Text = "FLG056"
        '
        'tsmFLG058
        '
        Me.tsmFLG058.Name = "tsmFLG058"
        Me.tsmFLG058.Size = New System.Drawing.Size(158, 26)
        Me.tsmFLG058.Text = "FLG058"
        '
        'tsmFLG059
        '
        Me.tsmFLG059.Name = "tsmFLG059"
        Me.tsmFLG059.Size = New System.Drawing.Size(158, 26)
        Me.tsmFLG059.Text = "FLG059"
        '
        'tsmFLG024
        '
        Me.tsmFLG024.Name = "tsmFLG024"
        Me.tsmFLG024.Size = New System.Drawing.Size(158, 26)
        Me.tsmFLG024.Text = "FLG024"
        '
        'tsmFLG055
        '
        Me.tsmFLG055.Name = "tsmFLG055"
        Me.tsmFLG055.Size = New System.Drawing.Size(158, 26)
        Me.tsmFLG055.Text = "FLG055"
        '
        'tsmFLG022
        '
        Me.tsmFLG022.Name = "tsmFLG022"
        Me.tsmFLG022.Size = New System.Drawing.Size(158, 26)
        Me.tsmFLG022.Text = "FLG022"
        '
        'tsmINT
        '
        Me.tsmINT.Name = "tsmINT"
        Me.tsmINT.Size = New System.Drawing.Size(158, 26)
        Me.tsmINT.Text = "INT"
        '
        'tsmNADPD
        '
        Me.tsmNADPD.Name = "tsmNADPD"
        Me.tsmNADPD.Size = New System.Drawing.Size(85, 24)
        Me.tsmNADPD.Text = "NADPD"
        '
        'tsmNAVCU
        '
        Me.tsmNAVCU.Name = "tsmNAVCU"
        Me.tsmNAVCU.Size = New System.Drawing.Size(63, 24)
        Me.tsmNAVCU.Text = "NAVCU"
        '
        'lvCurrentTags
        '
        Me.lvCurrentTags.AllowColumnReorder = True
        Me.lvCurrentTags.CheckBoxes = True
        Me.lvCurrentTags.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chPosition, Me.chBundleID, Me.chProcessAt, Me.chWidth, Me.chThickness, Me.chStatus, Me.chEPC})
        Me.lvCurrentTags.ContextMenuStrip = Me.cxTagList
        Me.lvCurrentTags.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvCurrentTags.FullRowSelect = True
        Me.lvCurrentTags.GridLines = True
        Me.lvCurrentTags.Location = New System.Drawing.Point(3, 25)
        Me.lvCurrentTags.Name = "lvCurrentTags"
        Me.lvCurrentTags.Size = New System.Drawing.Size(602, 192)
        Me.lvCurrentTags.TabIndex = 0
        Me.lvCurrentTags.UseCompatibleStateImageBehavior = False
        Me.lvCurrentTags.View = System.Windows.Forms.View.Details
        '
        'chPosition
        '
        Me.chPosition.Text = "Position"
        '
        'chBundleID
        '
        Me.chBundleID.Text = "Bundle ID"
        '
        'chProcessAt
        '
        Me.chProcessAt.Text = "Process At"
        Me.chProcessAt.Width = 120
        '
        'chWidth
        '
        Me.chWidth.Text = "Width"
        '
        'chThickness
        '
        Me.chThickness.Text = "Thickness"
        '
        'chStatus
        '
        Me.chStatus.Text = "Status"
        Me.chStatus.Width = 120
        '
        'chEPC
        '
        Me.chEPC.Text = "EPC"
        Me.chEPC.Width = 200
        '
        'lvLastTags
        '
        Me.lvLastTags.AllowColumnReorder = True
        Me.lvLastTags.CheckBoxes = True
        Me.lvLastTags.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6, Me.ColumnHeader7})
        Me.lvLastTags.ContextMenuStrip = Me.cxSpoofScanner
        Me.lvLastTags.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvLastTags.FullRowSelect = True
        Me.lvLastTags.GridLines = True
        Me.lvLastTags.Location = New System.Drawing.Point(3, 25)
        Me.lvLastTags.Name = "lvLastTags"
        Me.lvLastTags.Size = New System.Drawing.Size(1086, 192)
        Me.lvLastTags.TabIndex = 2
        Me.lvLastTags.UseCompatibleStateImageBehavior = False
        Me.lvLastTags.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "TagType"
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Transaction"
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Current Location"
        Me.ColumnHeader3.Width = 120
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Destination"
        Me.ColumnHeader4.Width = 120
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Work Order"
        Me.ColumnHeader5.Width = 120
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Count"
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "EPC"
        Me.ColumnHeader7.Width = 200
        '
        'StatusLabel_AWC
        '
        Me.StatusLabel_AWC.BackColor = System.Drawing.Color.Transparent
        Me.StatusLabel_AWC.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.StatusLabel_AWC.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel_LastNAAP, Me.StatusLabel_AWCState})
        Me.StatusLabel_AWC.Location = New System.Drawing.Point(0, 0)
        Me.StatusLabel_AWC.Name = "StatusLabel_AWC"
        Me.StatusLabel_AWC.Size = New System.Drawing.Size(285, 22)
        Me.StatusLabel_AWC.SizingGrip = False
        Me.StatusLabel_AWC.TabIndex = 10
        '
        'StatusLabel_LastNAAP
        '
        Me.StatusLabel_LastNAAP.BackColor = System.Drawing.Color.OrangeRed
        Me.StatusLabel_LastNAAP.Name = "StatusLabel_LastNAAP"
        Me.StatusLabel_LastNAAP.Size = New System.Drawing.Size(113, 17)
        Me.StatusLabel_LastNAAP.Spring = True
        Me.StatusLabel_LastNAAP.Text = "(Last NAAP)"
        '
        'StatusLabel_AWCState
        '
        Me.StatusLabel_AWCState.BackColor = System.Drawing.Color.OrangeRed
        Me.StatusLabel_AWCState.Name = "StatusLabel_AWCState"
        Me.StatusLabel_AWCState.Size = New System.Drawing.Size(133, 17)
        Me.StatusLabel_AWCState.Spring = True
        Me.StatusLabel_AWCState.Text = "(AWC State)"
        '
        'StatusLabel_PWD
        '
        Me.StatusLabel_PWD.BackColor = System.Drawing.Color.Transparent
        Me.StatusLabel_PWD.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.StatusLabel_PWD.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel_PWDConnection, Me.StatusLabel_PWDResult})
        Me.StatusLabel_PWD.Location = New System.Drawing.Point(0, 0)
        Me.StatusLabel_PWD.Name = "StatusLabel_PWD"
        Me.StatusLabel_PWD.Size = New System.Drawing.Size(1016, 22)
        Me.StatusLabel_PWD.SizingGrip = False
        Me.StatusLabel_PWD.TabIndex = 11
        '
        'StatusLabel_PWDConnection
        '
        Me.StatusLabel_PWDConnection.BackColor = System.Drawing.Color.OrangeRed
        Me.StatusLabel_PWDConnection.Name = "StatusLabel_PWDConnection"
        Me.StatusLabel_PWDConnection.Size = New System.Drawing.Size(524, 17)
        Me.StatusLabel_PWDConnection.Spring = True
        '
        'StatusLabel_PWDResult
        '
        Me.StatusLabel_PWDResult.BackColor = System.Drawing.Color.OrangeRed
        Me.StatusLabel_PWDResult.Name = "StatusLabel_PWDResult"
        Me.StatusLabel_PWDResult.Size = New System.Drawing.Size(477, 17)
        Me.StatusLabel_PWDResult.Spring = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.BackColor = System.Drawing.Color.OrangeRed
        Me.StatusStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel_Time, Me.StatusLabel_Version})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 588)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1302, 22)
        Me.StatusStrip1.TabIndex = 14
        '
        'StatusLabel_Time
        '
        Me.StatusLabel_Time.BackColor = System.Drawing.Color.OrangeRed
        Me.StatusLabel_Time.Name = "StatusLabel_Time"
        Me.StatusLabel_Time.Size = New System.Drawing.Size(640, 17)
        Me.StatusLabel_Time.Spring = True
        '
        'StatusLabel_Version
        '
        Me.StatusLabel_Version.BackColor = System.Drawing.Color.OrangeRed
        Me.StatusLabel_Version.Name = "StatusLabel_Version"
        Me.StatusLabel_Version.Size = New System.Drawing.Size(647, 17)
        Me.StatusLabel_Version.Spring = True
        Me.StatusLabel_Version.Text = "Version"
        Me.StatusLabel_Version.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.Text = "CabineTRACK"
        Me.NotifyIcon1.Visible = True
        '
        'cxTagList
        '
        Me.cxTagList.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.cxTagList.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmSetAsDupe, Me.mnuRemoveBundle, Me.tsmPrintLabel, Me.debugActionSeperator, Me.mnuShowNID, Me.mnuSpoofScanner})
        Me.cxTagList.Name = "cxTagList"
        Me.cxTagList.Size = New System.Drawing.Size(212, 126)
        '
        'tsmSetAsDupe
        '
        Me.tsmSetAsDupe.Name = "tsmSetAsDupe"
        Me.tsmSetAsDupe.Size = New System.Drawing.Size(211, 24)
        Me.tsmSetAsDupe.Text = "Set As Dupe"
        '
        'mnuRemoveBundle
        '
        Me.mnuRemoveBundle.Name = "mnuRemoveBundle"
        Me.mnuRemoveBundle.Size = New System.Drawing.Size(211, 24)
        Me.mnuRemoveBundle.Text = "Remove Bundle"
        '
        'tsmPrintLabel
        '
        Me.tsmPrintLabel.Name = "tsmPrintLabel"
        Me.tsmPrintLabel.Size = New System.Drawing.Size(211, 24)
        Me.tsmPrintLabel.Text = "Print Label"
        '
        'debugActionSeperator
        '
        Me.debugActionSeperator.Name = "debugActionSeperator"
        Me.debugActionSeperator.Size = New System.Drawing.Size(208, 6)
        '
        'mnuShowNID
        '
        Me.mnuShowNID.Name = "mnuShowNID"
        Me.mnuShowNID.Size = New System.Drawing.Size(211, 24)
        Me.mnuShowNID.Text = "Show NID"
        '
        'mnuSpoofScanner
        '
        Me.mnuSpoofScanner.Name = "mnuSpoofScanner"
        Me.mnuSpoofScanner.Size = New System.Drawing.Size(211, 24)
        Me.mnuSpoofScanner.Text = "Spoof Scanner"
        '
        'cxSpoofScanner
        '
        Me.cxSpoofScanner.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.cxSpoofScanner.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmSS13D5, Me.tsmSS13F1})
        Me.cxSpoofScanner.Name = "cxSpoofScanner"
        Me.cxSpoofScanner.Size = New System.Drawing.Size(108, 52)
        '
        'tsmSS13D5
        '
        Me.tsmSS13D5.Name = "tsmSS13D5"
        Me.tsmSS13D5.Size = New System.Drawing.Size(107, 24)
        Me.tsmSS13D5.Text = "13D5"
        '
        'tsmSS13F1
        '
        Me.tsmSS13F1.Name = "tsmSS13F1"
        Me.tsmSS13F1.Size = New System.Drawing.Size(107, 24)
        Me.tsmSS13F1.Text = "13F1"
        '
        'cxTagInfo
        '
        Me.cxTagInfo.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.cxTagInfo.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cxiRemove, Me.cxiPocket})
        Me.cxTagInfo.Name = "cxTagInfo"
        Me.cxTagInfo.Size = New System.Drawing.Size(167, 52)
        '
        'cxiRemove
        '
        Me.cxiRemove.Name = "cxiRemove"
        Me.cxiRemove.Size = New System.Drawing.Size(166, 24)
        Me.cxiRemove.Text = "Remove"
        '
        'cxiPocket
        '
        Me.cxiPocket.Name = "cxiPocket"
        Me.cxiPocket.Size = New System.Drawing.Size(166, 24)
        Me.cxiPocket.Text = "Set As Pocket"
        '
        'cxPulseFeed
        '
        Me.cxPulseFeed.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.cxPulseFeed.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmFPPAC, Me.tsmFPSENF})
        Me.cxPulseFeed.Name = "ContextMenuStrip1"
        Me.cxPulseFeed.Size = New System.Drawing.Size(103, 52)
        '
        'tsmFPPAC
        '
        Me.tsmFPPAC.Name = "tsmFPPAC"
        Me.tsmFPPAC.Size = New System.Drawing.Size(102, 24)
        Me.tsmFPPAC.Text = "FPPAC"
        '
        'tsmFPSENF
        '
        Me.tsmFPSENF.Name = "tsmFPSENF"
        Me.tsmFPSENF.Size = New System.Drawing.Size(102, 24)
        Me.tsmFPSENF.Text = "SENF"
        '
        'cxLiveTimer
        '
        Me.cxLiveTimer.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.cxLiveTimer.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ResetTimerToolStripMenuItem})
        Me.cxLiveTimer.Name = "ContextMenuStrip1"
        Me.cxLiveTimer.Size = New System.Drawing.Size(153, 28)
        '
        'ResetTimerToolStripMenuItem
        '
        Me.ResetTimerToolStripMenuItem.Name = "ResetTimerToolStripMenuItem"
        Me.ResetTimerToolStripMenuItem.Size = New System.Drawing.Size(152, 24)
        Me.ResetTimerToolStripMenuItem.Text = "Reset Timer"
        '
        'cxPackList
        '
        Me.cxPackList.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.cxPackList.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cxiPlDelete, Me.cxiPlRejectBecause, Me.cxiPlReject, Me.cxiPlRouteDefault, Me.cxiSpoofRouteDefault})
        Me.cxPackList.Name = "ContextMenuStrip1"
        Me.cxPackList.Size = New System.Drawing.Size(198, 100)
        '
        'cxiPlDelete
        '
        Me.cxiPlDelete.Name = "cxiPlDelete"
        Me.cxiPlDelete.Size = New System.Drawing.Size(197, 24)
        Me.cxiPlDelete.Text = "Delete"
        '
        'cxiPlRejectBecause
        '
        Me.cxiPlRejectBecause.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cxstWrongWidth, Me.cxstWrongThickness, Me.cxstOther})
        Me.cxiPlRejectBecause.Name = "cxiPlRejectBecause"
        Me.cxiPlRejectBecause.Size = New System.Drawing.Size(197, 24)
        Me.cxiPlRejectBecause.Text = "Reject for being ..."
        '
        'cxstWrongWidth
        '
        Me.cxstWrongWidth.Name = "cxstWrongWidth"
        Me.cxstWrongWidth.Size = New System.Drawing.Size(177, 26)
        Me.cxstWrongWidth.Text = "Wrong width"
        '
        'cxstWrongThickness
        '
        Me.cxstWrongThickness.Name = "cxstWrongThickness"
        Me.cxstWrongThickness.Size = New System.Drawing.Size(177, 26)
        Me.cxstWrongThickness.Text = "Wrong thickness"
        '
        'cxstOther
        '
        Me.cxstOther.Name = "cxstOther"
        Me.cxstOther.Size = New System.Drawing.Size(177, 26)
        Me.cxstOther.Text = "Other"
        '
        'cxiPlReject
        '
        Me.cxiPlReject.Name = "cxiPlReject"
        Me.cxiPlReject.Size = New System.Drawing.Size(197, 24)
        Me.cxiPlReject.Text = "Reject"
        '
        'cxiPlRouteDefault
        '
        Me.cxiPlRouteDefault.Name = "cxiPlRouteDefault"
        Me.cxiPlRouteDefault.Size = New System.Drawing.Size(197, 24)
        Me.cxiPlRouteDefault.Text = "Route Default"
        '
        'cxiSpoofRouteDefault
        '
        Me.cxiSpoofRouteDefault.Name = "cxiSpoofRouteDefault"
        Me.cxiSpoofRouteDefault.Size = New System.Drawing.Size(197, 24)
        Me.cxiSpoofRouteDefault.Text = "Spoof Default Route"
        '
        'tsm01
        '
        Me.tsm01.Name = "tsm01"
        Me.tsm01.Size = New System.Drawing.Size(92, 22)
        Me.tsm01.Text = "01"
        '
        'tsm02
        '
        Me.tsm02.Name = "tsm02"
        Me.tsm02.Size = New System.Drawing.Size(92, 22)
        Me.tsm02.Text = "02"
        '
        'tsmRouting21
        '
        Me.tsmRouting21.Name = "tsmRouting21"
        Me.tsmRouting21.Size = New System.Drawing.Size(150, 26)
        Me.tsmRouting21.Text = "21"
        '
        'tsmRouting22
        '
        Me.tsmRouting22.Name = "tsmRouting22"
        Me.tsmRouting22.Size = New System.Drawing.Size(150, 26)
        Me.tsmRouting22.Text = "22"
        '
        'tsmRouting31
        '
        Me.tsmRouting31.Name = "tsmRouting31"
        Me.tsmRouting31.Size = New System.Drawing.Size(150, 26)
        Me.tsmRouting31.Text = "31"
        '
        'tsmRouting32
        '
        Me.tsmRouting32.Name = "tsmRouting32"
        Me.tsmRouting32.Size = New System.Drawing.Size(150, 26)
        Me.tsmRouting32.Text = "32"
        '
        'tsmRouting34
        '
        Me.tsmRouting34.Name = "tsmRouting34"
        Me.tsmRouting34.Size = New System.Drawing.Size(150, 26)
        Me.tsmRouting34.Text = "34"
        '
        'cxPrintLabel
        '
        Me.cxPrintLabel.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.cxPrintLabel.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmPLCurBundle, Me.tsmPLs})
        Me.cxPrintLabel.Name = "cxPrintLabel"
        Me.cxPrintLabel.Size = New System.Drawing.Size(179, 52)
        '
        'tsmPLCurBundle
        '
        Me.tsmPLCurBundle.Name = "tsmPLCurBundle"
        Me.tsmPLCurBundle.Size = New System.Drawing.Size(178, 24)
        Me.tsmPLCurBundle.Text = "Cur.Bundle Label"
        '
        'tsmPLs
        '
        Me.tsmPLs.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmPL1, Me.tsmPL2, Me.tsmPL3})
        Me.tsmPLs.Name = "tsmPLs"
        Me.tsmPLs.Size = New System.Drawing.Size(178, 24)
        Me.tsmPLs.Text = "Prior Labels"
        '
        'tsmPL1
        '
        Me.tsmPL1.Name = "tsmPL1"
        Me.tsmPL1.Size = New System.Drawing.Size(104, 26)
        Me.tsmPL1.Text = "#1"
        '
        'tsmPL2
        '
        Me.tsmPL2.Name = "tsmPL2"
        Me.tsmPL2.Size = New System.Drawing.Size(104, 26)
        Me.tsmPL2.Text = "#2"
        '
        'tsmPL3
        '
        Me.tsmPL3.Name = "tsmPL3"
        Me.tsmPL3.Size = New System.Drawing.Size(104, 26)
        Me.tsmPL3.Text = "#3"
        '
        'tsmPLDefault
        '
        Me.tsmPLDefault.Name = "tsmPLDefault"
        Me.tsmPLDefault.Size = New System.Drawing.Size(32, 19)
        '
        'bwTagList
        '
        Me.bwTagList.WorkerReportsProgress = True
        '
        'bwPrintLabel
        '
        Me.bwPrintLabel.WorkerReportsProgress = True
        '
        'bwPWDSend
        '
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(854, 34)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(87, 17)
        Me.Label2.TabIndex = 29
        Me.Label2.Text = "Live Packlist"
        '
        'tmrLiveTimer
        '
        Me.tmrLiveTimer.Enabled = True
        Me.tmrLiveTimer.Interval = 1000
        '
        'lvPackList
        '
        Me.lvPackList.CheckBoxes = True
        Me.lvPackList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chBarcode, Me.chTime, Me.chLocation, Me.chDestination})
        Me.lvPackList.ContextMenuStrip = Me.cxPackList
        Me.lvPackList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvPackList.Location = New System.Drawing.Point(3, 25)
        Me.lvPackList.Name = "lvPackList"
        Me.lvPackList.Size = New System.Drawing.Size(758, 169)
        Me.lvPackList.TabIndex = 30
        Me.lvPackList.UseCompatibleStateImageBehavior = False
        Me.lvPackList.View = System.Windows.Forms.View.Details
        '
        'chBarcode
        '
        Me.chBarcode.Text = "Barcode"
        '
        'chTime
        '
        Me.chTime.Text = "Time"
        '
        'chLocation
        '
        Me.chLocation.Text = "Location"
        '
        'chDestination
        '
        Me.chDestination.Text = "Destination"
        '
        'gbTags
        '
        Me.gbTags.Controls.Add(Me.lvCurrentTags)
        Me.gbTags.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbTags.Location = New System.Drawing.Point(614, 3)
        Me.gbTags.Name = "gbTags"
        Me.tlpCommands.SetRowSpan(Me.gbTags, 2)
        Me.gbTags.Size = New System.Drawing.Size(604, 220)
        Me.gbTags.TabIndex = 31
        Me.gbTags.TabStop = False
        Me.gbTags.Text = "Current Tag List"
        '
        'gbQueue
        '
        Me.gbQueue.Controls.Add(Me.lvLastTags)
        Me.gbQueue.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbQueue.Location = New System.Drawing.Point(3, 229)
        Me.gbQueue.Name = "gbQueue"
        Me.tlpCommands.SetRowSpan(Me.gbQueue, 2)
        Me.gbQueue.Size = New System.Drawing.Size(604, 225)
        Me.gbQueue.TabIndex = 32
        Me.gbQueue.TabStop = False
        Me.gbQueue.Text = "Movements"
        '
        'gbCurrentBundle
        '
        Me.gbCurrentBundle.Controls.Add(Me.lvPackList)
        Me.gbCurrentBundle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbCurrentBundle.Location = New System.Drawing.Point(614, 229)
        Me.gbCurrentBundle.Name = "gbCurrentBundle"
        Me.tlpCommands.SetRowSpan(Me.gbCurrentBundle, 2)
        Me.gbCurrentBundle.Size = New System.Drawing.Size(604, 225)
        Me.gbCurrentBundle.TabIndex = 33
        Me.gbCurrentBundle.TabStop = False
        Me.gbCurrentBundle.Text = "Current Bundle"
        '
        'cbLive
        '
        Me.cbLive.AutoSize = True
        Me.cbLive.Location = New System.Drawing.Point(952, 30)
        Me.cbLive.Name = "cbLive"
        Me.cbLive.Size = New System.Drawing.Size(90, 21)
        Me.cbLive.TabIndex = 35
        Me.cbLive.Text = "Hold Page"
        Me.cbLive.UseVisualStyleBackColor = True
        '
        'StatusLabel_Middle
        '
        Me.StatusLabel_Middle.BackColor = System.Drawing.Color.Transparent
        Me.StatusLabel_Middle.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.StatusLabel_Middle.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel_FromAWC, Me.StatusLabel_Server, Me.StatusLabel_ToAWC})
        Me.StatusLabel_Middle.Location = New System.Drawing.Point(0, 0)
        Me.StatusLabel_Middle.Name = "StatusLabel_Middle"
        Me.StatusLabel_Middle.Size = New System.Drawing.Size(1302, 22)
        Me.StatusLabel_Middle.SizingGrip = False
        Me.StatusLabel_Middle.TabIndex = 39
        '
        'StatusLabel_FromAWC
        '
        Me.StatusLabel_FromAWC.Name = "StatusLabel_FromAWC"
        Me.StatusLabel_FromAWC.Size = New System.Drawing.Size(421, 17)
        Me.StatusLabel_FromAWC.Spring = True
        Me.StatusLabel_FromAWC.Text = "From AWC:"
        '
        'StatusLabel_Server
        '
        Me.StatusLabel_Server.Name = "StatusLabel_Server"
        Me.StatusLabel_Server.Size = New System.Drawing.Size(421, 17)
        Me.StatusLabel_Server.Spring = True
        Me.StatusLabel_Server.Text = "Server:"
        '
        'StatusLabel_ToAWC
        '
        Me.StatusLabel_ToAWC.Name = "StatusLabel_ToAWC"
        Me.StatusLabel_ToAWC.Size = New System.Drawing.Size(421, 17)
        Me.StatusLabel_ToAWC.Spring = True
        Me.StatusLabel_ToAWC.Text = "To AWC:"
        '
        'cbLabels
        '
        Me.cbLabels.FormattingEnabled = True
        Me.cbLabels.Location = New System.Drawing.Point(1047, 30)
        Me.cbLabels.Name = "cbLabels"
        Me.cbLabels.Size = New System.Drawing.Size(182, 24)
        Me.cbLabels.TabIndex = 44
        '
        'bwServerSend
        '
        '
        'gbCommands
        '
        Me.gbCommands.Controls.Add(Me.tlpCommands)
        Me.gbCommands.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbCommands.Location = New System.Drawing.Point(614, 0)
        Me.gbCommands.Margin = New System.Windows.Forms.Padding(0)
        Me.gbCommands.Name = "gbCommands"
        Me.gbCommands.Padding = New System.Windows.Forms.Padding(0)
        Me.gbCommands.Size = New System.Drawing.Size(688, 0)
        Me.gbCommands.TabIndex = 45
        Me.gbCommands.Text = "Commands"
        '
        'tlpCommands
        '
        Me.tlpCommands.ColumnCount = 2
        Me.tlpCommands.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 112.0!))
        Me.tlpCommands.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpCommands.Controls.Add(Me.btnNAVCU, 1, 2)
        Me.tlpCommands.Controls.Add(Me.btnPulseStart, 1, 4)
        Me.tlpCommands.Controls.Add(Me.btnPulseStop, 1, 5)
        Me.tlpCommands.Controls.Add(Me.btnReset, 0, 0)
        Me.tlpCommands.Controls.Add(Me.btnStop, 0, 1)
        Me.tlpCommands.Controls.Add(Me.rbManual, 0, 4)
        Me.tlpCommands.Controls.Add(Me.rbAuto, 0, 5)
        Me.tlpCommands.Controls.Add(Me.btnShutdown, 1, 0)
        Me.tlpCommands.Controls.Add(Me.btnNAADC, 1, 3)
        Me.tlpCommands.Controls.Add(Me.btnNAACKAdd, 0, 2)
        Me.tlpCommands.Controls.Add(Me.btnNAACKRemove, 0, 3)
        Me.tlpCommands.Controls.Add(Me.btnNAGRP, 1, 1)
        Me.tlpCommands.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpCommands.Location = New System.Drawing.Point(0, 0)
        Me.tlpCommands.Margin = New System.Windows.Forms.Padding(0)
        Me.tlpCommands.Name = "tlpCommands"
        Me.tlpCommands.RowCount = 6
        Me.tlpCommands.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.tlpCommands.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.tlpCommands.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.tlpCommands.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.tlpCommands.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpCommands.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpCommands.Size = New System.Drawing.Size(0, 0)
        Me.tlpCommands.TabIndex = 0
        '
        'btnNAVCU
        '
        Me.btnNAVCU.AllowDrop = True
        Me.btnNAVCU.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnNAVCU.Location = New System.Drawing.Point(115, 83)
        Me.btnNAVCU.Name = "btnNAVCU"
        Me.btnNAVCU.Size = New System.Drawing.Size(109, 34)
        Me.btnNAVCU.TabIndex = 6
        Me.btnNAVCU.Text = "NAVCU"
        Me.btnNAVCU.UseVisualStyleBackColor = True
        '
        'bwNAVCUSend
        '
        Me.bwNAVCUSend.WorkerReportsProgress = True
        Me.bwNAVCUSend.WorkerSupportsCancellation = True
        '
        'btnPulseStart
        '
        Me.btnPulseStart.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnPulseStart.Location = New System.Drawing.Point(115, 163)
        Me.btnPulseStart.Name = "btnPulseStart"
        Me.btnPulseStart.Size = New System.Drawing.Size(109, 34)
        Me.btnPulseStart.TabIndex = 3
        Me.btnPulseStart.Text = "Start"
        Me.btnPulseStart.UseVisualStyleBackColor = True
        '
        'btnPulseStop
        '
        Me.btnPulseStop.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnPulseStop.Location = New System.Drawing.Point(115, 203)
        Me.btnPulseStop.Name = "btnPulseStop"
        Me.btnPulseStop.Size = New System.Drawing.Size(109, 34)
        Me.btnPulseStop.TabIndex = 11
        Me.btnPulseStop.Text = "Stop"
        Me.btnPulseStop.UseVisualStyleBackColor = True
        '
        'btnReset
        '
        Me.btnReset.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnReset.Location = New System.Drawing.Point(3, 3)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(106, 34)
        Me.btnReset.TabIndex = 4
        Me.btnReset.Text = "Reset AWC"
        Me.btnReset.UseVisualStyleBackColor = True
        '
        'btnStop
        '
        Me.btnStop.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnStop.Location = New System.Drawing.Point(3, 43)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(106, 34)
        Me.btnStop.TabIndex = 5
        Me.btnStop.Text = "Force Stop"
        Me.btnStop.UseVisualStyleBackColor = True
        '
        'rbManual
        '
        Me.rbManual.AutoSize = True
        Me.rbManual.Checked = True
        Me.tlpCommands.SetColumnSpan(Me.rbManual, 2)
        Me.rbManual.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rbManual.Location = New System.Drawing.Point(3, 163)
        Me.rbManual.Name = "rbManual"
        Me.rbManual.Size = New System.Drawing.Size(106, 34)
        Me.rbManual.TabIndex = 1
        Me.rbManual.TabStop = True
        Me.rbManual.Text = "Manual"
        Me.rbManual.UseVisualStyleBackColor = True
        '
        'rbAuto
        '
        Me.rbAuto.AutoSize = True
        Me.tlpCommands.SetColumnSpan(Me.rbAuto, 2)
        Me.rbAuto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rbAuto.Location = New System.Drawing.Point(3, 203)
        Me.rbAuto.Name = "rbAuto"
        Me.rbAuto.Size = New System.Drawing.Size(106, 34)
        Me.rbAuto.TabIndex = 2
        Me.rbAuto.Text = "Auto"
        Me.rbAuto.UseVisualStyleBackColor = True
        '
        'btnShutdown
        '
        Me.btnShutdown.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnShutdown.Location = New System.Drawing.Point(115, 3)
        Me.btnShutdown.Name = "btnShutdown"
        Me.btnShutdown.Size = New System.Drawing.Size(109, 34)
        Me.btnShutdown.TabIndex = 16
        Me.btnShutdown.Text = "Shutdown"
        Me.btnShutdown.UseVisualStyleBackColor = True
        '
        'btnNAADC
        '
        Me.btnNAADC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnNAADC.Location = New System.Drawing.Point(115, 123)
        Me.btnNAADC.Name = "btnNAADC"
        Me.btnNAADC.Size = New System.Drawing.Size(109, 34)
        Me.btnNAADC.TabIndex = 9
        Me.btnNAADC.Text = "NAADC"
        Me.btnNAADC.UseVisualStyleBackColor = True
        '
        'btnNAACKAdd
        '
        Me.btnNAACKAdd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnNAACKAdd.Location = New System.Drawing.Point(3, 83)
        Me.btnNAACKAdd.Name = "btnNAACKAdd"
        Me.btnNAACKAdd.Size = New System.Drawing.Size(106, 34)
        Me.btnNAACKAdd.TabIndex = 14
        Me.btnNAACKAdd.Text = "NAACK"
        Me.btnNAACKAdd.UseVisualStyleBackColor = True
        '
        'btnNAACKRemove
        '
        Me.btnNAACKRemove.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnNAACKRemove.Location = New System.Drawing.Point(3, 123)
        Me.btnNAACKRemove.Name = "btnNAACKRemove"
        Me.btnNAACKRemove.Size = New System.Drawing.Size(106, 34)
        Me.btnNAACKRemove.TabIndex = 15
        Me.btnNAACKRemove.Text = "NAACK"
        Me.btnNAACKRemove.UseVisualStyleBackColor = True
        '
        'btnNAGRP
        '
        Me.btnNAGRP.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnNAGRP.Location = New System.Drawing.Point(115, 43)
        Me.btnNAGRP.Name = "btnNAGRP"
        Me.btnNAGRP.Size = New System.Drawing.Size(109, 34)
        Me.btnNAGRP.TabIndex = 13
        Me.btnNAGRP.Text = "NAGRP"
        Me.btnNAGRP.UseVisualStyleBackColor = True
        '
        'gbActions
        '
        Me.gbActions.Controls.Add(Me.gbRouting)
        Me.gbActions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbActions.Location = New System.Drawing.Point(0, 0)
        Me.gbActions.Margin = New System.Windows.Forms.Padding(0)
        Me.gbActions.Name = "gbActions"
        Me.gbActions.Padding = New System.Windows.Forms.Padding(0)
        Me.gbActions.Size = New System.Drawing.Size(610, 0)
        Me.gbActions.TabIndex = 46
        Me.gbActions.Text = "Operator Actions"
        '
        'gbRouting
        '
        Me.gbRouting.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbRouting.Location = New System.Drawing.Point(0, 0)
        Me.gbRouting.Margin = New System.Windows.Forms.Padding(0)
        Me.gbRouting.Name = "gbRouting"
        Me.gbRouting.Size = New System.Drawing.Size(610, 0)
        Me.gbRouting.TabIndex = 49
        Me.gbRouting.TabStop = False
        Me.gbRouting.Text = "Default Redirects"
        '
        'tmFEP
        '
        '
        'bwFEP
        '
        '
        'tmITO
        '
        '
        'tmr1Reminder
        '
        '
        'tmr10Reminder
        '
        '
        'tmr30Reminder
        '
        '
        'cxBundleSize
        '
        Me.cxBundleSize.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.cxBundleSize.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cxPopBtm, Me.cxPopTop, Me.cxPushBtm, Me.cxPushTop})
        Me.cxBundleSize.Name = "cxBundleSize"
        Me.cxBundleSize.Size = New System.Drawing.Size(177, 100)
        '
        'cxPopBtm
        '
        Me.cxPopBtm.Name = "cxPopBtm"
        Me.cxPopBtm.Size = New System.Drawing.Size(176, 24)
        Me.cxPopBtm.Text = "Pop Bottom"
        '
        'cxPopTop
        '
        Me.cxPopTop.Name = "cxPopTop"
        Me.cxPopTop.Size = New System.Drawing.Size(176, 24)
        Me.cxPopTop.Text = "Pop Top"
        '
        'cxPushBtm
        '
        Me.cxPushBtm.Name = "cxPushBtm"
        Me.cxPushBtm.Size = New System.Drawing.Size(176, 24)
        Me.cxPushBtm.Text = "Push Bottom"
        '
        'cxPushTop
        '
        Me.cxPushTop.Name = "cxPushTop"
        Me.cxPushTop.Size = New System.Drawing.Size(176, 24)
        Me.cxPushTop.Text = "Push Top"
        '
        'cbTestMode
        '
        Me.cbTestMode.AutoSize = True
        Me.cbTestMode.Location = New System.Drawing.Point(110, 30)
        Me.cbTestMode.Margin = New System.Windows.Forms.Padding(4, 2, 4, 2)
        Me.cbTestMode.Name = "cbTestMode"
        Me.cbTestMode.Size = New System.Drawing.Size(99, 21)
        Me.cbTestMode.TabIndex = 46
        Me.cbTestMode.Text = "Test Mode"
        Me.cbTestMode.UseVisualStyleBackColor = True
        '
        'cbLabelType
        '
        Me.cbLabelType.AutoSize = True
        Me.cbLabelType.Checked = True
        Me.cbLabelType.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbLabelType.Location = New System.Drawing.Point(13, 31)
        Me.cbLabelType.Margin = New System.Windows.Forms.Padding(4, 2, 4, 2)
        Me.cbLabelType.Name = "cbLabelType"
        Me.cbLabelType.Size = New System.Drawing.Size(92, 21)
        Me.cbLabelType.TabIndex = 45
        Me.cbLabelType.Text = "Pickups?"
        Me.cbLabelType.UseVisualStyleBackColor = True
        '
        'bwAWCReceive
        '
        '
        'bwAWCSend
        '
        '
        'bwSTIReceive
        '
        '
        'bwSTISend
        '
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.AutoSize = True
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.gbCurrentBundle, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.gbQueue, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.gbTags, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.gbCommands, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.gbActions, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 28)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 2.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1302, 454)
        Me.TableLayoutPanel1.TabIndex = 47
        '
        'tsm01A
        '
        Me.tsm01A.Name = "tsm01A"
        Me.tsm01A.Size = New System.Drawing.Size(92, 22)
        Me.tsm01A.Text = "01A"
        '
        'tsm01B
        '
        Me.tsm01B.Name = "tsm01B"
        Me.tsm01B.Size = New System.Drawing.Size(92, 22)
        Me.tsm01B.Text = "01B"
        '
        'tsmNAGRP
        '
        Me.tsmNAGRP.Name = "tsmNAGRP"
        Me.tsmNAGRP.Size = New System.Drawing.Size(241, 26)
        Me.tsmNAGRP.Text = "NAGRP"
        '
        'Divider
        '
        Me.Divider.BackColor = System.Drawing.Color.Teal
        Me.Divider.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.Divider.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel_Online, Me.StatusLabel_Modbus, Me.StatusLabel_MachineMesssage})
        Me.Divider.Location = New System.Drawing.Point(0, 482)
        Me.Divider.Name = "Divider"
        Me.Divider.Size = New System.Drawing.Size(1302, 20)
        Me.Divider.SizingGrip = False
        Me.Divider.TabIndex = 48
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1302, 610)
        Me.Controls.Add(Me.cbLabelType)
        Me.Controls.Add(Me.cbTestMode)
        Me.Controls.Add(Me.cbLive)
        Me.Controls.Add(Me.cbLabels)
        Me.Controls.Add(Me.Divider)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MinimumSize = New System.Drawing.Size(583, 400)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "CabineTRACK"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusLabel_AWC.ResumeLayout(False)
        Me.StatusLabel_AWC.PerformLayout()
        Me.StatusLabel_PWD.ResumeLayout(False)
        Me.StatusLabel_PWD.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.cxTagList.ResumeLayout(False)
        Me.cxSpoofScanner.ResumeLayout(False)
        Me.cxTagInfo.ResumeLayout(False)
        Me.cxPulseFeed.ResumeLayout(False)
        Me.cxLiveTimer.ResumeLayout(False)
        Me.cxPackList.ResumeLayout(False)
        Me.cxPrintLabel.ResumeLayout(False)
        Me.gbTags.ResumeLayout(False)
        Me.gbQueue.ResumeLayout(False)
        Me.gbCurrentBundle.ResumeLayout(False)
        Me.StatusLabel_Middle.ResumeLayout(False)
        Me.StatusLabel_Middle.PerformLayout()
        Me.gbCommands.ResumeLayout(False)
        Me.tlpCommands.ResumeLayout(False)
        Me.tlpCommands.PerformLayout()
        Me.gbActions.ResumeLayout(False)
        Me.cxBundleSize.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Divider.ResumeLayout(False)
        Me.Divider.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
