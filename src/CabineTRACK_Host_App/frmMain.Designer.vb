Namespace CabineTRACK_Host_App
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Me.MenuBar = New System.Windows.Forms.MenuStrip()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTools = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuToolsEditStations = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuToolsOptions = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusBar = New System.Windows.Forms.StatusStrip()
        Me.tsslDatabaseStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.pnlStationStatus = New System.Windows.Forms.Panel()
        Me.chkKeepWindowOnTop = New System.Windows.Forms.CheckBox()
        Me.chkMinimizeToSysTray = New System.Windows.Forms.CheckBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me._components)
        Me.lsvStations = New System.Windows.Forms.ListView()
        Me.clnStationName = New System.Windows.Forms.ColumnHeader()
        Me.clnLocation = New System.Windows.Forms.ColumnHeader()
        Me.clnLine = New System.Windows.Forms.ColumnHeader()
        Me.clnIsEnabled = New System.Windows.Forms.ColumnHeader()
        Me.clnIsRunning = New System.Windows.Forms.ColumnHeader()
        Me.clnHealth = New System.Windows.Forms.ColumnHeader()
        Me.clnStationID = New System.Windows.Forms.ColumnHeader()
        Me.MenuBar.SuspendLayout()
        Me.StatusBar.SuspendLayout()
        Me.pnlStationStatus.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuBar
        '
        Me.MenuBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuTools, Me.mnuHelp})
        Me.MenuBar.Name = "MenuBar"
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileExit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Text = "&File"
        Me.mnuFileExit.Name = "mnuFileExit"
        Me.mnuFileExit.Text = "E&xit"
        Me.mnuTools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuToolsEditStations, Me.mnuToolsOptions})
        Me.mnuTools.Name = "mnuTools"
        Me.mnuTools.Text = "&Tools"
        Me.mnuToolsEditStations.Name = "mnuToolsEditStations"
        Me.mnuToolsEditStations.Text = "&Edit Stations..."
        Me.mnuToolsOptions.Name = "mnuToolsOptions"
        Me.mnuToolsOptions.Text = "&Options..."
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelpAbout})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Text = "&Help"
        Me.mnuHelpAbout.Name = "mnuHelpAbout"
        Me.mnuHelpAbout.Text = "&About..."
        AddHandler Me.mnuFileExit.Click, AddressOf Me.FileExit_Click
        AddHandler Me.mnuToolsEditStations.Click, AddressOf Me.EditStations_Click
        AddHandler Me.mnuToolsOptions.Click, AddressOf Me.Options_Click
        AddHandler Me.mnuHelpAbout.Click, AddressOf Me.ShowAbout_Click
        '
        'StatusBar
        '
        Me.StatusBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsslDatabaseStatus})
        Me.StatusBar.Name = "StatusBar"
        Me.tsslDatabaseStatus.Name = "tsslDatabaseStatus"
        Me.tsslDatabaseStatus.Text = "Database"
        '
        'pnlStationStatus
        '
        Me.pnlStationStatus.Controls.Add(Me.chkKeepWindowOnTop)
        Me.pnlStationStatus.Controls.Add(Me.chkMinimizeToSysTray)
        Me.pnlStationStatus.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlStationStatus.Height = 28
        Me.pnlStationStatus.Name = "pnlStationStatus"
        Me.chkKeepWindowOnTop.AutoSize = True
        Me.chkKeepWindowOnTop.Location = New System.Drawing.Point(8, 5)
        Me.chkKeepWindowOnTop.Name = "chkKeepWindowOnTop"
        Me.chkKeepWindowOnTop.Text = "Keep window on top"
        Me.chkMinimizeToSysTray.AutoSize = True
        Me.chkMinimizeToSysTray.Location = New System.Drawing.Point(180, 5)
        Me.chkMinimizeToSysTray.Name = "chkMinimizeToSysTray"
        Me.chkMinimizeToSysTray.Text = "Minimize to system tray"
        '
        'lsvStations
        '
        Me.lsvStations.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.clnStationName, Me.clnLocation, Me.clnLine, Me.clnIsEnabled, Me.clnIsRunning, Me.clnHealth, Me.clnStationID})
        Me.lsvStations.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lsvStations.FullRowSelect = True
        Me.lsvStations.Name = "lsvStations"
        Me.lsvStations.ShowItemToolTips = True
        Me.lsvStations.View = System.Windows.Forms.View.Details
        Me.clnStationName.Text = "Station"
        Me.clnStationName.Width = 120
        Me.clnLocation.Text = "Description"
        Me.clnLocation.Width = 150
        Me.clnLine.Text = "Connection"
        Me.clnLine.Width = 80
        Me.clnIsEnabled.Text = "Enabled"
        Me.clnIsEnabled.Width = 80
        Me.clnIsRunning.Text = "Running"
        Me.clnIsRunning.Width = 80
        Me.clnHealth.Text = "Reader"
        Me.clnHealth.Width = 80
        Me.clnStationID.Text = "Configuration"
        Me.clnStationID.Width = 300
        '
        'frmMain
        '
        Me.ClientSize = New System.Drawing.Size(800, 300)
        Me.Controls.Add(Me.lsvStations)
        Me.Controls.Add(Me.pnlStationStatus)
        Me.Controls.Add(Me.StatusBar)
        Me.Controls.Add(Me.MenuBar)
        Me.MainMenuStrip = Me.MenuBar
        Me.Name = "frmMain"
        Me.Text = "CabineTRACK Host App"
        Me.MenuBar.ResumeLayout(False)
        Me.MenuBar.PerformLayout()
        Me.StatusBar.ResumeLayout(False)
        Me.StatusBar.PerformLayout()
        Me.pnlStationStatus.ResumeLayout(False)
        Me.pnlStationStatus.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub


    Friend WithEvents HelpToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ContentsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents IndexToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SearchToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents toolStripSeparator5 As ToolStripSeparator
    Friend WithEvents AboutToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents OptionsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CustomizeToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SelectAllToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents toolStripSeparator4 As ToolStripSeparator
    Friend WithEvents MenuBar As MenuStrip
    Friend WithEvents FileToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents NewToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents OpenToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents toolStripSeparator As ToolStripSeparator
    Friend WithEvents SaveToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SaveAsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents toolStripSeparator1 As ToolStripSeparator
    Friend WithEvents PrintToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents PrintPreviewToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents toolStripSeparator2 As ToolStripSeparator
    Friend WithEvents ExitToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EditToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents UndoToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents RedoToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents toolStripSeparator3 As ToolStripSeparator
    Friend WithEvents CutToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CopyToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents PasteToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents StatusBar As StatusStrip
    Friend WithEvents ReportsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Report1ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Report2ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EnableStationToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents OptionsToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents mnuFile As ToolStripMenuItem
    Friend WithEvents mnuFileExit As ToolStripMenuItem
    Friend WithEvents mnuTools As ToolStripMenuItem
    Friend WithEvents mnuToolsEditStations As ToolStripMenuItem
    Friend WithEvents mnuToolsOptions As ToolStripMenuItem
    Friend WithEvents mnuHelp As ToolStripMenuItem
    Friend WithEvents mnuHelpContents As ToolStripMenuItem
    Friend WithEvents mnuHelpIndex As ToolStripMenuItem
    Friend WithEvents mnuHelpSearch As ToolStripMenuItem
    Friend WithEvents mnuHelpSeparator1 As ToolStripSeparator
    Friend WithEvents mnuHelpAbout As ToolStripMenuItem
    Friend WithEvents tsslDatabaseStatus As ToolStripStatusLabel
    Friend WithEvents tsslDatabaseStatus2 As ToolStripStatusLabel
    Friend WithEvents lsvStations As ListView
    Friend WithEvents clnLocation As ColumnHeader
    Friend WithEvents clnStationName As ColumnHeader
    Friend WithEvents clnStationID As ColumnHeader
    Friend WithEvents clnIsEnabled As ColumnHeader
    Friend WithEvents clnIsRunning As ColumnHeader
    Friend WithEvents clnHealth As ColumnHeader
    Friend WithEvents clnLine As ColumnHeader
End Class
End Namespace
