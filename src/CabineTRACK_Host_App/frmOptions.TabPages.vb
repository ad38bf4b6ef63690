' Options dialog logic: on load it selects the General tab, hides two checkboxes, creates a form
' validator whose focus moves switch tabs, and fills the fields from App.Configuration. The SQL
' login checkbox and the RFID test button each build a connection string from the current fields
' and hand it to a save routine. OK keeps the dialog open unless ValidateAndSave returns True.
Imports RenleTro.Utilities
Imports RenleTro.Windows.Forms
Namespace CabineTRACK_Host_App
Partial Public Class frmOptions
    Inherits System.Windows.Forms.Form

    'Form Validator

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)

        ' Cleared before the first SelectTab call, so no earlier tab is held as current.
        Me._currentTab = Nothing
        WireButtonHandlers(Me.btnGeneral)
        SelectTab(Me.btnGeneral)

        Me.chkUseTrackShift.Visible = False
        Me.chkUseSecurity.Visible = False

        'Create a form validator object
        Me._formValidator = New FormValidator()

        'Set events to handle
        AddHandler _formValidator.MovingFocusToControl, AddressOf mValidator_MovingFocusToControl

        LoadSettings()

    End Sub

    Private Sub OnSqlLoginCheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The control stays disabled until SaveSqlConnection returns, then is enabled again.
        Me.cbCabineTRACKUseSqlLogin.Enabled = False
        SaveSqlConnection(BuildSqlConnectionString())
        Me.cbCabineTRACKUseSqlLogin.Enabled = True
    End Sub

    Private Sub OnTestRfidConnectionClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTestRFIDExportConnStr.Click
        Me.btnTestRFIDExportConnStr.Enabled = False
        SaveOdbcConnection(BuildOdbcConnectionString())
        Me.btnTestRFIDExportConnStr.Enabled = True
    End Sub

    Private Sub OnOkClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Setting DialogResult on a modal form closes it, so a failed validation leaves the dialog
        ' open and unsaved.
        If ValidateAndSave() Then
            SaveSettings()
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub OnCancelClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub


    Public Sub mValidator_MovingFocusToControl(ByVal Ctrl As Control)
        ' TryCast gives Nothing when the control's parent is not a TabPage, and that Nothing is
        ' passed on to SelectTab.
        SelectTab(TryCast(Ctrl.Parent, TabPage), Nothing)
    End Sub


    Private Sub LoadSettings()
        'Begin setup code for RFID export settings
        Me.cbCabineTRACKUseSqlLogin.Checked = App.Configuration.CabineTRACKuseSqlLogin

        Me.txtCabineTRACKInitialCatalog.Text = App.Configuration.CabineTRACKdb_initialcatalog
        Me.txtCabineTRACKDatasource.Text = App.Configuration.CabineTRACKdb_datasource
        Me.chkUseSecurity.Checked = (App.Configuration.UseSecurity = True)
        ' Must follow the two text field assignments above, because BuildSqlConnectionString reads
        ' those fields.
        Me._primaryPath = BuildSqlConnectionString()

        Me.txtRFIDExportODBCDSN.Text = App.Configuration.RFIDExportODBCDSN
        Me.txtRFIDExportUser.Text = App.Configuration.RFIDExportUser
        Me.txtRFIDExportPassword.Text = App.Configuration.RFIDExportPassword
        ' Built only after the three RFID fields are filled, for the same reason.
        Me._odbcConnectionString = BuildOdbcConnectionString()
    End Sub

End Class
End Namespace
