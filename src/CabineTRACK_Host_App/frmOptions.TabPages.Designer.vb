Namespace CabineTRACK_Host_App
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOptions
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If _components IsNot Nothing Then
                _components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Friend WithEvents lblOptionName As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblSeparator As System.Windows.Forms.Label
    Friend WithEvents lblDbNoteLabel As System.Windows.Forms.Label
    Friend WithEvents lblDbNoteText As System.Windows.Forms.Label
    Friend WithEvents tlpMenu As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnDatabase As System.Windows.Forms.Button
    Friend WithEvents btnSecurity As System.Windows.Forms.Button
    Friend WithEvents btnGeneral As System.Windows.Forms.Button
    Friend WithEvents tbcOptions As System.Windows.Forms.TabControl
    Friend WithEvents tabGeneral As System.Windows.Forms.TabPage
    Friend WithEvents cbEnableVerboseLogging As System.Windows.Forms.CheckBox
    Friend WithEvents tabTagData As System.Windows.Forms.TabPage
    Friend WithEvents btnExpProcCode As System.Windows.Forms.Button
    Friend WithEvents txtMfrCode As System.Windows.Forms.TextBox
    Friend WithEvents txtStationId As System.Windows.Forms.TextBox
    Friend WithEvents txtPlantCode As System.Windows.Forms.TextBox
    Friend WithEvents lblStationId As System.Windows.Forms.Label
    Friend WithEvents lblPlantCode As System.Windows.Forms.Label
    Friend WithEvents lblMfrCode As System.Windows.Forms.Label
    Friend WithEvents cboFilterValue As System.Windows.Forms.ComboBox
    Friend WithEvents lblFilterValue As System.Windows.Forms.Label
    Friend WithEvents tabShifts As System.Windows.Forms.TabPage
    Friend WithEvents lblShift1StartTime As System.Windows.Forms.Label
    Friend WithEvents dtpShift1StartTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblShift2StartTime As System.Windows.Forms.Label
    Friend WithEvents dtpShift2StartTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblShift3StartTime As System.Windows.Forms.Label
    Friend WithEvents dtpShift3StartTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents tabRG900RFID As System.Windows.Forms.TabPage
    Friend WithEvents lblRG900SerialNumber As System.Windows.Forms.Label
    Friend WithEvents cboRG900SerialNumber As System.Windows.Forms.ComboBox
    Friend WithEvents lblRG900Power As System.Windows.Forms.Label
    Friend WithEvents txtRG900Power As System.Windows.Forms.TextBox
    Friend WithEvents lblRG900PowerUoM As System.Windows.Forms.Label
    Friend WithEvents btnTestConnection As System.Windows.Forms.Button
    Friend WithEvents lblRG900Status As System.Windows.Forms.Label
    Friend WithEvents lblRG900Info As System.Windows.Forms.Label
    Friend WithEvents tabEmailNotification As System.Windows.Forms.TabPage
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents lblFromAdrs As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents tabDatabase As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents txtCabineTRACKUser As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtCabineTRACKPassword As System.Windows.Forms.TextBox
    Friend WithEvents btnTestCabineTRACKConnectionString As System.Windows.Forms.Button
    Friend WithEvents cbCabineTRACKUseSqlLogin As System.Windows.Forms.CheckBox
    Friend WithEvents txtCabineTRACKInitialCatalog As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtCabineTRACKDatasource As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents txtRFIDExportUser As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtRFIDExportPassword As System.Windows.Forms.TextBox
    Friend WithEvents btnTestRFIDExportConnStr As System.Windows.Forms.Button
    Friend WithEvents txtRFIDExportODBCDSN As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tabSecurity As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblCurrentPassword As System.Windows.Forms.Label
    Friend WithEvents btnSetNewPassword As System.Windows.Forms.Button
    Friend WithEvents txtNewPassword2 As System.Windows.Forms.TextBox
    Friend WithEvents lblNewPassword2 As System.Windows.Forms.Label
    Friend WithEvents txtNewPassword1 As System.Windows.Forms.TextBox
    Friend WithEvents lblNewPassword1 As System.Windows.Forms.Label
    Friend WithEvents txtCurrentPassword As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents txtPassword2Current As System.Windows.Forms.TextBox
    Friend WithEvents txtPassword2New1 As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtPassword2New2 As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents btnSetNewPassword2 As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label

End Class
End Namespace
