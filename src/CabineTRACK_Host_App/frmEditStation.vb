' Adds a new station or edits an existing one, checking the input against the list of stations the
' caller already has. On load the form sets its title by mode and builds a FormValidator with
' pattern rules for name, description and IP address, plus a second validator for the alias when
' an alias is in use. OK runs those rules first, then ValidateInputs checks for duplicate names
' and addresses and checks the alias, and only then does SaveConfig build the result into
' StnConfig. Ticking or clearing the alias check box creates or drops the alias validator.
Imports FormValidator = RenleTro.Windows.Forms.FormValidator

Namespace CabineTRACK_Host_App
Public Class frmEditStation

    ''' <summary>
    ''' The caller supplies this list, and the form only reads it for the duplicate checks in
    ''' ValidateInputs.
    ''' </summary>
    Private ReadOnly _currentStations As List(Of StationConfig)
    Private _Validator As FormValidator
    Private _AliasValidator As FormValidator

    '---------------------------------------------------------------------------------------------------------------
    Public Sub New(StnConfig As StationConfig, StnList As List(Of StationConfig))

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _StnConfig = StnConfig
        ' If StnConfig is Nothing the form is in Add mode, and any other value puts it in Edit
        ' mode, which both OnLoad and ConfigureValidator test.
        _currentStations = StnList

    End Sub

    '---------------------------------------------------------------------------------------------------------------
    Public Property StnConfig As StationConfig

    '---------------------------------------------------------------------------------------------------------------
    Protected Overrides Sub OnLoad(e As EventArgs)

        MyBase.OnLoad(e)

        ' For example, passing Nothing for the station gives the title "Add Station".
        Me.Text = If(_StnConfig IsNot Nothing, "Edit ", "Add ") & "Station"

        'Initialise Form Validations

        Call ConfigureValidator()

    End Sub

    '---------------------------------------------------------------------------------------------------------------
    Private Sub _btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click

        ' Because of AndAlso, the duplicate and alias checks run only when the field rules pass,
        ' and the config is saved only when both pass.
        If _Validator.ValidateAll() AndAlso
            ValidateInputs() Then
            SaveConfig()
            DialogResult = DialogResult.OK
            Close()
        End If

    End Sub

    '---------------------------------------------------------------------------------------------------------------
    Private Sub _btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click

        Close()

    End Sub

    Private Sub OnControlValidated(control As Control, isValid As Boolean)

        ' The OK button follows the result of whichever control was validated last, so one failing
        ' field disables OK until a later validation passes.
        btnOK.Enabled = isValid

    End Sub

    '---------------------------------------------------------------------------------------------------------------
    Private Sub ConfigureValidator()

        _Validator = New FormValidator()

        AddHandler _Validator.ControlValidated, AddressOf OnControlValidated

        ' The name can be typed only when adding, so in Edit mode ValidateInputs skips the
        ' duplicate-name check.
        txtName.Enabled = (_StnConfig Is Nothing)

        ' In Add mode this empty StationConfig supplies the starting values, and in Edit mode the
        ' existing station replaces it.
        Dim st As StationConfig = New StationConfig()

        'Station name validation.

        If (_StnConfig IsNot Nothing) Then

            st = _StnConfig

        End If

        _Validator.AddValidator(
            txtName,
            st.Name,
            "^[a-zA-Z0-9\-_ ]+$",
            True)

        'Station Description

        _Validator.AddValidator(txtDescription, st.Description, "^[a-zA-Z0-9\-_ ]*$", True)

        'Station IP Address validation.

        _Validator.AddIPAddressValidator(txtIPAddress, st.IPAddress)

        ' With no stored alias the panel starts disabled and no alias validator is built here.
        If String.IsNullOrEmpty(st.StationAlias) Then

            pnlAliasName.Enabled = False
            cbEnableStationAlias.Checked = False

            Return
        End If

        cbEnableStationAlias.Checked = True
        pnlAliasName.Enabled = True

        'Station Alias validation.
        _AliasValidator = New FormValidator()

        ' Unlike the description pattern, which uses *, this pattern uses + and so rejects an
        ' empty alias.
        _AliasValidator.AddValidator(txtStationAliasName, st.StationAlias, "^[a-zA-Z0-9\-_ ]+$", True)

    End Sub

    '---------------------------------------------------------------------------------------------------------------
    Private Function ValidateInputs() As Boolean

        Dim stn = txtName.Text.Trim()

        If txtName.Enabled Then

            'Check if station name already exists.

            For Each existingStation In _currentStations
                ' The first station with a matching name stops the check, shows a warning and
                ' returns False.
                If stn <> existingStation.Name Then Continue For

                MessageBox.Show(
                    String.Format("A station named '{0}' already exists." & vbNewLine & vbNewLine & "Please select a new name.", stn),
                    "Verify change station",
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Exclamation)

                Return False
            Next

        End If

        Dim address = txtIPAddress.Text.Trim()

        'Check if station IP address already exists.

        If address <> "" Then

            ' A blank address skips this loop, so any number of stations may leave the IP address
            ' empty.
            For Each existingStation In _currentStations

                'Skip the station being edited, otherwise its own IP address would always be reported as a duplicate.

                If stn = existingStation.Name Then Continue For

                If address <> existingStation.IPAddress Then Continue For

                MessageBox.Show(
                    String.Format("IP Address '{0}' already exists in Station '{1}'" & vbNewLine & vbNewLine & "Please select a new address.", address, existingStation.Name),
                    "Verify change station",
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Exclamation)

                Return False

            Next
        End If

        If cbEnableStationAlias.Checked Then

            ' _AliasValidator is set whenever the box is checked, either here in setup or in
            ' CheckedChanged.
            If Not _AliasValidator.ValidateAll() Then

                MessageBox.Show("Alias name is empty.", "Verify change station", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                txtStationAliasName.Focus()

                Return False
            End If
        End If

        Return True

    End Function

    '---------------------------------------------------------------------------------------------------------------
    Private Sub SaveConfig()

        ' The rules run again here, and if any fails StnConfig keeps its earlier value.
        If _Validator.ValidateAll() Then

            ' A new object replaces StnConfig rather than changing the one passed in, so the
            ' caller reads the result through the StnConfig property.
            _StnConfig =
                New StationConfig() With
                        {
                            .Name = txtName.Text.Trim(),
                            .Description = txtDescription.Text.Trim()
                        }

            _StnConfig.IPAddress = txtIPAddress.Text.Trim()

            If cbEnableStationAlias.Checked Then
                ' If the box is cleared StationAlias is never set, so the saved station has no
                ' alias.
                _StnConfig.StationAlias = txtStationAliasName.Text.Trim()
            End If

        End If

    End Sub

    '---------------------------------------------------------------------------------------------------------------
    Private Sub cbEnableStationAlias_CheckedChanged(sender As Object, e As EventArgs) Handles cbEnableStationAlias.CheckedChanged

        pnlAliasName.Enabled = cbEnableStationAlias.Checked

        If cbEnableStationAlias.Checked Then

            If _AliasValidator Is Nothing Then

                _AliasValidator = New FormValidator()
                ' The alias text box's current text becomes the starting value, and the handler
                ' links the alias result to the OK button.
                _AliasValidator.AddValidator(txtStationAliasName, txtStationAliasName.Text, "^[a-zA-Z0-9\-_ ]+$", True)
                AddHandler _AliasValidator.ControlValidated, AddressOf OnControlValidated
            End If

            Return
        End If

        If _AliasValidator IsNot Nothing Then

            ' The validator is detached from OnControlValidated before it is dropped, and ticking
            ' the box again builds a new one.
            RemoveHandler _AliasValidator.ControlValidated, AddressOf OnControlValidated

            _AliasValidator = Nothing
        End If

    End Sub

End Class
End Namespace
