Namespace CabineTRACK_Host_App
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOptions
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim TreeNode7 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("General")
        Dim TreeNode8 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Database")
        Dim TreeNode9 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Email Notifications")
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOptions))
        Me.pnlEmailNotification = New System.Windows.Forms.Panel()
        Me.chkEnableEmailNotifications = New System.Windows.Forms.CheckBox()
        Me.lblSMTPServerName = New System.Windows.Forms.Label()
        Me.txtSMTPServerName = New System.Windows.Forms.TextBox()
        Me.lblFromAddress = New System.Windows.Forms.Label()
        Me.txtFromAddress = New System.Windows.Forms.TextBox()
        Me.lblToAddress = New System.Windows.Forms.Label()
        Me.txtToAddress = New System.Windows.Forms.TextBox()
        Me.lblSubject = New System.Windows.Forms.Label()
        Me.txtSubject = New System.Windows.Forms.TextBox()
        Me.btnSendTestEmail = New System.Windows.Forms.Button()
        Me.pnlGeneral = New System.Windows.Forms.Panel()
        Me.pnlOptions = New System.Windows.Forms.Panel()
        Me.pnlDatabase = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtSnapshotSrcConnStr = New System.Windows.Forms.TextBox()
        Me.btnTestSnapshotSrcConnStr = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtSnapshotDstConnStr = New System.Windows.Forms.TextBox()
        Me.btnTestSnapshotDstConnStr = New System.Windows.Forms.Button()
        Me.lblCabineTRACKDbConnStr = New System.Windows.Forms.Label()
        Me.txtCabineTRACKDbConnStr = New System.Windows.Forms.TextBox()
        Me.btnTestCabineTRACKDbConnStr = New System.Windows.Forms.Button()
        Me.lblRFIDExportDbConnStr = New System.Windows.Forms.Label()
        Me.txtRFIDExportDbConnStr = New System.Windows.Forms.TextBox()
        Me.btnTestRFIDExportDbConnStr = New System.Windows.Forms.Button()
        Me.lblDbNoteLabel = New System.Windows.Forms.Label()
        Me.lblDbNoteText = New System.Windows.Forms.Label()
        Me.tvwOptions = New System.Windows.Forms.TreeView()
        Me.lblOptionName = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblSeparator = New System.Windows.Forms.Label()
        Me.pnlSnapShotExportDB = New System.Windows.Forms.Panel()
        Me.pnlEmailNotification.SuspendLayout()
        Me.pnlOptions.SuspendLayout()
        Me.pnlDatabase.SuspendLayout()
        Me.pnlSnapShotExportDB.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlEmailNotification
        '
        Me.pnlEmailNotification.Controls.Add(Me.chkEnableEmailNotifications)
        Me.pnlEmailNotification.Controls.Add(Me.lblSMTPServerName)
        Me.pnlEmailNotification.Controls.Add(Me.txtSMTPServerName)
        Me.pnlEmailNotification.Controls.Add(Me.lblFromAddress)
        Me.pnlEmailNotification.Controls.Add(Me.txtFromAddress)
        Me.pnlEmailNotification.Controls.Add(Me.lblToAddress)
        Me.pnlEmailNotification.Controls.Add(Me.txtToAddress)
        Me.pnlEmailNotification.Controls.Add(Me.lblSubject)
        Me.pnlEmailNotification.Controls.Add(Me.txtSubject)
        Me.pnlEmailNotification.Controls.Add(Me.btnSendTestEmail)
        Me.pnlEmailNotification.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlEmailNotification.Location = New System.Drawing.Point(0, 0)
        Me.pnlEmailNotification.Name = "pnlEmailNotification"
        Me.pnlEmailNotification.Size = New System.Drawing.Size(427, 224)
        Me.pnlEmailNotification.TabIndex = 5
        '
        'chkEnableEmailNotifications
        '
        Me.chkEnableEmailNotifications.AutoSize = True
        Me.chkEnableEmailNotifications.Location = New System.Drawing.Point(14, 14)
        Me.chkEnableEmailNotifications.Name = "chkEnableEmailNotifications"
        Me.chkEnableEmailNotifications.Size = New System.Drawing.Size(150, 17)
        Me.chkEnableEmailNotifications.TabIndex = 3
        Me.chkEnableEmailNotifications.Text = "Enable Email Notifications"
        Me.chkEnableEmailNotifications.UseVisualStyleBackColor = True
        '
        'lblSMTPServerName
        '
        Me.lblSMTPServerName.AutoSize = True
        Me.lblSMTPServerName.Location = New System.Drawing.Point(32, 73)
        Me.lblSMTPServerName.Name = "lblSMTPServerName"
        Me.lblSMTPServerName.Size = New System.Drawing.Size(95, 13)
        Me.lblSMTPServerName.TabIndex = 11
        Me.lblSMTPServerName.Text = "SMTP Server Host:"
        '
        'txtSMTPServerName
        '
        Me.txtSMTPServerName.Location = New System.Drawing.Point(130, 70)
        Me.txtSMTPServerName.Name = "txtSMTPServerName"
        Me.txtSMTPServerName.Size = New System.Drawing.Size(281, 20)
        Me.txtSMTPServerName.TabIndex = 5
        '
        'lblFromAddress
        '
        Me.lblFromAddress.AutoSize = True
        Me.lblFromAddress.Location = New System.Drawing.Point(32, 142)
        Me.lblFromAddress.Name = "lblFromAddress"
        Me.lblFromAddress.Size = New System.Drawing.Size(75, 13)
        Me.lblFromAddress.TabIndex = 8
        Me.lblFromAddress.Text = "From Address:"
        '
        'txtFromAddress
        '
        Me.txtFromAddress.Location = New System.Drawing.Point(130, 139)
        Me.txtFromAddress.Name = "txtFromAddress"
        Me.txtFromAddress.Size = New System.Drawing.Size(281, 20)
        Me.txtFromAddress.TabIndex = 6
        '
        'lblToAddress
        '
        Me.lblToAddress.AutoSize = True
        Me.lblToAddress.Location = New System.Drawing.Point(32, 162)
        Me.lblToAddress.Name = "lblToAddress"
        Me.lblToAddress.Size = New System.Drawing.Size(66, 13)
        Me.lblToAddress.TabIndex = 9
        Me.lblToAddress.Text = "To Address:"
        '
        'txtToAddress
        '
        Me.txtToAddress.Location = New System.Drawing.Point(130, 159)
        Me.txtToAddress.Name = "txtToAddress"
        Me.txtToAddress.Size = New System.Drawing.Size(281, 20)
        Me.txtToAddress.TabIndex = 10
        '
        'lblSubject
        '
        Me.lblSubject.AutoSize = True
        Me.lblSubject.Location = New System.Drawing.Point(31, 119)
        Me.lblSubject.Name = "lblSubject"
        Me.lblSubject.Size = New System.Drawing.Size(46, 13)
        Me.lblSubject.TabIndex = 13
        Me.lblSubject.Text = "Subject:"
        '
        'txtSubject
        '
        Me.txtSubject.Location = New System.Drawing.Point(130, 116)
        Me.txtSubject.Name = "txtSubject"
        Me.txtSubject.Size = New System.Drawing.Size(281, 20)
        Me.txtSubject.TabIndex = 7
        '
        'btnSendTestEmail
        '
        Me.btnSendTestEmail.Location = New System.Drawing.Point(14, 178)
        Me.btnSendTestEmail.Name = "btnSendTestEmail"
        Me.btnSendTestEmail.Size = New System.Drawing.Size(103, 38)
        Me.btnSendTestEmail.TabIndex = 4
        Me.btnSendTestEmail.Text = "Send &&Test Email"
        Me.btnSendTestEmail.UseVisualStyleBackColor = True
        '
        'pnlGeneral
        '
        Me.pnlGeneral.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlGeneral.Location = New System.Drawing.Point(0, 0)
        Me.pnlGeneral.Name = "pnlGeneral"
        Me.pnlGeneral.Size = New System.Drawing.Size(427, 224)
        Me.pnlGeneral.TabIndex = 6
        '
        'pnlOptions
        '
        Me.pnlOptions.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlOptions.Controls.Add(Me.pnlDatabase)
        Me.pnlOptions.Controls.Add(Me.pnlGeneral)
        Me.pnlOptions.Controls.Add(Me.pnlEmailNotification)
        Me.pnlOptions.Location = New System.Drawing.Point(162, 30)
        Me.pnlOptions.Name = "pnlOptions"
        Me.pnlOptions.Size = New System.Drawing.Size(427, 224)
        Me.pnlOptions.TabIndex = 0
        '
        'pnlDatabase
        '
        Me.pnlDatabase.Controls.Add(Me.lblCabineTRACKDbConnStr)
        Me.pnlDatabase.Controls.Add(Me.txtCabineTRACKDbConnStr)
        Me.pnlDatabase.Controls.Add(Me.btnTestCabineTRACKDbConnStr)
        Me.pnlDatabase.Controls.Add(Me.lblDbNoteLabel)
        Me.pnlDatabase.Controls.Add(Me.lblDbNoteText)
        Me.pnlDatabase.Controls.Add(Me.pnlSnapShotExportDB)
        Me.pnlDatabase.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDatabase.Location = New System.Drawing.Point(0, 0)
        Me.pnlDatabase.Name = "pnlDatabase"
        Me.pnlDatabase.Size = New System.Drawing.Size(427, 224)
        Me.pnlDatabase.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(11, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(156, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Snapshot Source Database:"
        '
        'txtSnapshotSrcConnStr
        '
        Me.txtSnapshotSrcConnStr.Location = New System.Drawing.Point(14, 25)
        Me.txtSnapshotSrcConnStr.Name = "txtSnapshotSrcConnStr"
        Me.txtSnapshotSrcConnStr.Size = New System.Drawing.Size(285, 165)
        Me.txtSnapshotSrcConnStr.TabIndex = 5
        '
        'btnTestSnapshotSrcConnStr
        '
        Me.btnTestSnapshotSrcConnStr.Location = New System.Drawing.Point(305, 25)
        Me.btnTestSnapshotSrcConnStr.Name = "btnTestSnapshotSrcConnStr"
        Me.btnTestSnapshotSrcConnStr.Size = New System.Drawing.Size(111, 43)
        Me.btnTestSnapshotSrcConnStr.TabIndex = 0
        Me.btnTestSnapshotSrcConnStr.Text = "&&Test"
        Me.btnTestSnapshotSrcConnStr.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(11, 195)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(162, 13)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Snapshot Destination Database:"
        '
        'txtSnapshotDstConnStr
        '
        Me.txtSnapshotDstConnStr.Location = New System.Drawing.Point(14, 210)
        Me.txtSnapshotDstConnStr.Name = "txtSnapshotDstConnStr"
        Me.txtSnapshotDstConnStr.Size = New System.Drawing.Size(285, 165)
        Me.txtSnapshotDstConnStr.TabIndex = 8
        '
        'btnTestSnapshotDstConnStr
        '
        Me.btnTestSnapshotDstConnStr.Location = New System.Drawing.Point(305, 210)
        Me.btnTestSnapshotDstConnStr.Name = "btnTestSnapshotDstConnStr"
        Me.btnTestSnapshotDstConnStr.Size = New System.Drawing.Size(111, 43)
        Me.btnTestSnapshotDstConnStr.TabIndex = 7
        Me.btnTestSnapshotDstConnStr.Text = "&&Test"
        Me.btnTestSnapshotDstConnStr.UseVisualStyleBackColor = True
        '
        'lblCabineTRACKDbConnStr
        '
        Me.lblCabineTRACKDbConnStr.AutoSize = True
        Me.lblCabineTRACKDbConnStr.Location = New System.Drawing.Point(11, 10)
        Me.lblCabineTRACKDbConnStr.Name = "lblCabineTRACKDbConnStr"
        Me.lblCabineTRACKDbConnStr.Size = New System.Drawing.Size(151, 13)
        Me.lblCabineTRACKDbConnStr.TabIndex = 6
        Me.lblCabineTRACKDbConnStr.Text = "CabineTRACK Database:"
        '
        'txtCabineTRACKDbConnStr
        '
        Me.txtCabineTRACKDbConnStr.Location = New System.Drawing.Point(14, 25)
        Me.txtCabineTRACKDbConnStr.Name = "txtCabineTRACKDbConnStr"
        Me.txtCabineTRACKDbConnStr.Size = New System.Drawing.Size(285, 84)
        Me.txtCabineTRACKDbConnStr.TabIndex = 5
        '
        'btnTestCabineTRACKDbConnStr
        '
        Me.btnTestCabineTRACKDbConnStr.Location = New System.Drawing.Point(305, 25)
        Me.btnTestCabineTRACKDbConnStr.Name = "btnTestCabineTRACKDbConnStr"
        Me.btnTestCabineTRACKDbConnStr.Size = New System.Drawing.Size(111, 43)
        Me.btnTestCabineTRACKDbConnStr.TabIndex = 0
        Me.btnTestCabineTRACKDbConnStr.Text = "&&Test"
        Me.btnTestCabineTRACKDbConnStr.UseVisualStyleBackColor = True
        '
        'lblRFIDExportDbConnStr
        '
        Me.lblRFIDExportDbConnStr.AutoSize = True
        Me.lblRFIDExportDbConnStr.Location = New System.Drawing.Point(11, 134)
        Me.lblRFIDExportDbConnStr.Name = "lblRFIDExportDbConnStr"
        Me.lblRFIDExportDbConnStr.Size = New System.Drawing.Size(129, 13)
        Me.lblRFIDExportDbConnStr.TabIndex = 9
        Me.lblRFIDExportDbConnStr.Text = "RFID Export Database:"
        '
        'txtRFIDExportDbConnStr
        '
        Me.txtRFIDExportDbConnStr.Location = New System.Drawing.Point(14, 150)
        Me.txtRFIDExportDbConnStr.Name = "txtRFIDExportDbConnStr"
        Me.txtRFIDExportDbConnStr.Size = New System.Drawing.Size(285, 43)
        Me.txtRFIDExportDbConnStr.TabIndex = 2
        '
        'btnTestRFIDExportDbConnStr
        '
        Me.btnTestRFIDExportDbConnStr.Location = New System.Drawing.Point(305, 150)
        Me.btnTestRFIDExportDbConnStr.Name = "btnTestRFIDExportDbConnStr"
        Me.btnTestRFIDExportDbConnStr.Size = New System.Drawing.Size(111, 43)
        Me.btnTestRFIDExportDbConnStr.TabIndex = 3
        Me.btnTestRFIDExportDbConnStr.Text = "&&Test"
        Me.btnTestRFIDExportDbConnStr.UseVisualStyleBackColor = True
        '
        'lblDbNoteLabel
        '
        Me.lblDbNoteLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblDbNoteLabel.AutoSize = True
        Me.lblDbNoteLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDbNoteLabel.ForeColor = System.Drawing.Color.Red
        Me.lblDbNoteLabel.Location = New System.Drawing.Point(11, 150)
        Me.lblDbNoteLabel.Name = "lblDbNoteLabel"
        Me.lblDbNoteLabel.Size = New System.Drawing.Size(37, 13)
        Me.lblDbNoteLabel.TabIndex = 2
        Me.lblDbNoteLabel.Text = "Note:"
        '
        'lblDbNoteText
        '
        Me.lblDbNoteText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDbNoteText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDbNoteText.Location = New System.Drawing.Point(11, 166)
        Me.lblDbNoteText.Name = "lblDbNoteText"
        Me.lblDbNoteText.Size = New System.Drawing.Size(405, 52)
        Me.lblDbNoteText.TabIndex = 3
        Me.lblDbNoteText.Text = "(IMPORTANT: This must be the same instance as the Output Folder / Database Connec" & _
    "tion in 'cTh-RFID Processor SSIS package' -> 'rfid_processor_InsertInto_RFIDDB.d" & _
    "tsx' package in SSIS)"
        '
        'tvwOptions
        '
        Me.tvwOptions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tvwOptions.Location = New System.Drawing.Point(7, 6)
        Me.tvwOptions.Name = "tvwOptions"
        TreeNode7.Name = "tvnGeneral"
        TreeNode7.Text = "General"
        TreeNode8.Name = "tvnDatabase"
        TreeNode8.Text = "Database"
        TreeNode9.Name = "tvnEmailNotification"
        TreeNode9.Text = "Email Notifications"
        Me.tvwOptions.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode7, TreeNode8, TreeNode9})
        Me.tvwOptions.Size = New System.Drawing.Size(149, 295)
        Me.tvwOptions.TabIndex = 8
        '
        'lblOptionName
        '
        Me.lblOptionName.BackColor = System.Drawing.SystemColors.ControlDark
        Me.lblOptionName.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOptionName.Location = New System.Drawing.Point(162, 6)
        Me.lblOptionName.Margin = New System.Windows.Forms.Padding(0)
        Me.lblOptionName.Name = "lblOptionName"
        Me.lblOptionName.Size = New System.Drawing.Size(427, 21)
        Me.lblOptionName.TabIndex = 10
        Me.lblOptionName.Text = "Options"
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(409, 262)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(80, 30)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(495, 262)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 30)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblSeparator
        '
        Me.lblSeparator.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSeparator.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSeparator.Location = New System.Drawing.Point(162, 257)
        Me.lblSeparator.Name = "lblSeparator"
        Me.lblSeparator.Size = New System.Drawing.Size(427, 2)
        Me.lblSeparator.TabIndex = 12
        '
        'pnlSnapShotExportDB
        '
        Me.pnlSnapShotExportDB.Controls.Add(Me.Label1)
        Me.pnlSnapShotExportDB.Controls.Add(Me.btnTestSnapshotSrcConnStr)
        Me.pnlSnapShotExportDB.Controls.Add(Me.txtSnapshotSrcConnStr)
        Me.pnlSnapShotExportDB.Controls.Add(Me.btnTestRFIDExportDbConnStr)
        Me.pnlSnapShotExportDB.Controls.Add(Me.txtRFIDExportDbConnStr)
        Me.pnlSnapShotExportDB.Controls.Add(Me.Label2)
        Me.pnlSnapShotExportDB.Controls.Add(Me.lblRFIDExportDbConnStr)
        Me.pnlSnapShotExportDB.Controls.Add(Me.txtSnapshotDstConnStr)
        Me.pnlSnapShotExportDB.Controls.Add(Me.btnTestSnapshotDstConnStr)
        Me.pnlSnapShotExportDB.Location = New System.Drawing.Point(3, 115)
        Me.pnlSnapShotExportDB.Name = "pnlSnapShotExportDB"
        Me.pnlSnapShotExportDB.Size = New System.Drawing.Size(419, 104)
        Me.pnlSnapShotExportDB.TabIndex = 11
        Me.pnlSnapShotExportDB.Visible = False
        '
        'frmOptions
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(592, 308)
        Me.ControlBox = False
        Me.Controls.Add(Me.tvwOptions)
        Me.Controls.Add(Me.lblOptionName)
        Me.Controls.Add(Me.pnlOptions)
        Me.Controls.Add(Me.lblSeparator)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmOptions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Options"
        Me.pnlEmailNotification.ResumeLayout(False)
        Me.pnlEmailNotification.PerformLayout()
        Me.pnlOptions.ResumeLayout(False)
        Me.pnlDatabase.ResumeLayout(False)
        Me.pnlDatabase.PerformLayout()
        Me.pnlSnapShotExportDB.ResumeLayout(False)
        Me.pnlSnapShotExportDB.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlGeneral As Panel
    Friend WithEvents pnlEmailNotification As Panel
    Friend WithEvents chkEnableEmailNotifications As CheckBox
    Friend WithEvents pnlOptions As Panel
    Friend WithEvents tvwOptions As TreeView
    Friend WithEvents btnSendTestEmail As Button
    Friend WithEvents txtFromAddress As TextBox
    Friend WithEvents lblToAddress As Label
    Friend WithEvents lblFromAddress As Label
    Friend WithEvents txtSubject As TextBox
    Friend WithEvents txtSMTPServerName As TextBox
    Friend WithEvents txtToAddress As TextBox
    Friend WithEvents lblSMTPServerName As Label
    Friend WithEvents pnlDatabase As Panel
    Friend WithEvents lblSubject As Label
    Friend WithEvents lblCabineTRACKDbConnStr As Label
    Friend WithEvents txtCabineTRACKDbConnStr As TextBox
    Friend WithEvents btnTestCabineTRACKDbConnStr As Button
    Friend WithEvents lblRFIDExportDbConnStr As Label
    Friend WithEvents txtRFIDExportDbConnStr As TextBox
    Friend WithEvents btnTestRFIDExportDbConnStr As Button
    Friend WithEvents txtSnapshotDstConnStr As TextBox
    Friend WithEvents btnTestSnapshotDstConnStr As Button
    Friend WithEvents txtSnapshotSrcConnStr As TextBox
    Friend WithEvents btnTestSnapshotSrcConnStr As Button
    Friend WithEvents pnlSnapShotExportDB As Panel
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents lblDbNoteLabel As Label
    Friend WithEvents lblDbNoteText As Label
    Friend WithEvents lblOptionName As Label
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents lblSeparator As Label
End Class
End Namespace
