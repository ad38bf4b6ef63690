Namespace CabineTRACK_Host_App
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditStations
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEditStations))
        Me.btnEdit = New System.Windows.Forms.Button()
        Me.btnNew = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.lblHorizSplit = New System.Windows.Forms.Label()
        Me.btnMoveDown = New System.Windows.Forms.Button()
        Me.mnuStationGrid = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmiEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmiEnabled = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmiMoveUp = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiMoveDown = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblDBError = New System.Windows.Forms.Label()
        Me.lvwStations = New System.Windows.Forms.ListView()
        Me.colName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colDescription = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colIPAddress = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.btnMoveUp = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.mnuStationGrid.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnEdit
        '
        resources.ApplyResources(Me.btnEdit, "btnEdit")
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.UseVisualStyleBackColor = True
        '
        'btnNew
        '
        resources.ApplyResources(Me.btnNew, "btnNew")
        Me.btnNew.Name = "btnNew"
        Me.btnNew.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        resources.ApplyResources(Me.btnDelete, "btnDelete")
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Name = "btnClose"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'lblHorizSplit
        '
        resources.ApplyResources(Me.lblHorizSplit, "lblHorizSplit")
        Me.lblHorizSplit.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblHorizSplit.Name = "lblHorizSplit"
        '
        'btnMoveDown
        '
        resources.ApplyResources(Me.btnMoveDown, "btnMoveDown")
        Me.btnMoveDown.Name = "btnMoveDown"
        Me.btnMoveDown.UseVisualStyleBackColor = True
        '
        'mnuStationGrid
        '
        resources.ApplyResources(Me.mnuStationGrid, "mnuStationGrid")
        Me.mnuStationGrid.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmiEdit, Me.cmiNew, Me.cmiDelete, Me.ToolStripSeparator1, Me.cmiEnabled, Me.ToolStripSeparator2, Me.cmiMoveUp, Me.cmiMoveDown})
        Me.mnuStationGrid.Name = "mnuStationGrid"
        Me.mnuStationGrid.ShowCheckMargin = True
        Me.mnuStationGrid.ShowImageMargin = False
        '
        'cmiEdit
        '
        resources.ApplyResources(Me.cmiEdit, "cmiEdit")
        Me.cmiEdit.Name = "cmiEdit"
        '
        'cmiNew
        '
        resources.ApplyResources(Me.cmiNew, "cmiNew")
        Me.cmiNew.Name = "cmiNew"
        '
        'cmiDelete
        '
        resources.ApplyResources(Me.cmiDelete, "cmiDelete")
        Me.cmiDelete.Name = "cmiDelete"
        '
        'ToolStripSeparator1
        '
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Visible = False
        '
        'cmiEnabled
        '
        Me.cmiEnabled.Checked = True
        Me.cmiEnabled.CheckState = System.Windows.Forms.CheckState.Checked
        resources.ApplyResources(Me.cmiEnabled, "cmiEnabled")
        Me.cmiEnabled.Name = "cmiEnabled"
        Me.cmiEnabled.Visible = False
        '
        'ToolStripSeparator2
        '
        resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        '
        'cmiMoveUp
        '
        resources.ApplyResources(Me.cmiMoveUp, "cmiMoveUp")
        Me.cmiMoveUp.Name = "cmiMoveUp"
        '
        'cmiMoveDown
        '
        resources.ApplyResources(Me.cmiMoveDown, "cmiMoveDown")
        Me.cmiMoveDown.Name = "cmiMoveDown"
        '
        'lblDBError
        '
        resources.ApplyResources(Me.lblDBError, "lblDBError")
        Me.lblDBError.BackColor = System.Drawing.Color.Red
        Me.lblDBError.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDBError.ForeColor = System.Drawing.Color.White
        Me.lblDBError.Name = "lblDBError"
        Me.lblDBError.Visible = False
        '
        'lvwStations
        '
        resources.ApplyResources(Me.lvwStations, "lvwStations")
        Me.lvwStations.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colName, Me.colDescription, Me.colIPAddress})
        Me.lvwStations.ContextMenuStrip = Me.mnuStationGrid
        Me.lvwStations.FullRowSelect = True
        Me.lvwStations.GridLines = True
        Me.lvwStations.HideSelection = False
        Me.lvwStations.MultiSelect = False
        Me.lvwStations.Name = "lvwStations"
        Me.lvwStations.ShowItemToolTips = True
        Me.lvwStations.UseCompatibleStateImageBehavior = False
        Me.lvwStations.View = System.Windows.Forms.View.Details
        '
        'colName
        '
        resources.ApplyResources(Me.colName, "colName")
        '
        'colDescription
        '
        resources.ApplyResources(Me.colDescription, "colDescription")
        '
        'colIPAddress
        '
        resources.ApplyResources(Me.colIPAddress, "colIPAddress")
        '
        'btnMoveUp
        '
        resources.ApplyResources(Me.btnMoveUp, "btnMoveUp")
        Me.btnMoveUp.Name = "btnMoveUp"
        Me.btnMoveUp.UseVisualStyleBackColor = True
        '
        'frmEditStations
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ControlBox = False
        Me.Controls.Add(Me.lblDBError)
        Me.Controls.Add(Me.lvwStations)
        Me.Controls.Add(Me.btnEdit)
        Me.Controls.Add(Me.btnNew)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.lblHorizSplit)
        Me.Controls.Add(Me.btnMoveUp)
        Me.Controls.Add(Me.btnMoveDown)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(800, 600)
        Me.MinimumSize = New System.Drawing.Size(250, 200)
        Me.Name = "frmEditStations"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.mnuStationGrid.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnEdit As System.Windows.Forms.Button
    Friend WithEvents btnNew As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents lblHorizSplit As System.Windows.Forms.Label
    Friend WithEvents btnMoveDown As System.Windows.Forms.Button
    Friend WithEvents mnuStationGrid As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmiEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmiDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmiNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmiEnabled As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmiMoveUp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmiMoveDown As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblDBError As System.Windows.Forms.Label
    Friend WithEvents lvwStations As System.Windows.Forms.ListView
    Friend WithEvents colName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colDescription As System.Windows.Forms.ColumnHeader
    Friend WithEvents colIPAddress As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnMoveUp As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
End Namespace
