Imports RenleTro
Imports RenleTro.Logger
Imports RenleTro.CabineTRACK.Lordezo
Imports WestWind.Utilities
Imports RenleTro.RFID.EPCglobal
Imports App.Singletons


Namespace CabineTRACK_Host_App
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Designer Owned Variables and properties"

#End Region

#Region " Private Member Variables "

#End Region

    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        ' The base call raises FormClosing first, and whatever its handlers put in e.Cancel is
        ' overwritten at the end by shouldExit. False keeps the form open. With no prompt that is
        ' PromptDefaultsToExit as read from settings. With a prompt it is True only for Yes.
        MyBase.OnFormClosing(e)

        ' Determine whether we should prompt the user before actually closing the app
        Dim bShowPrompt As Boolean = Settings.ApplicationGroupFile.PromptOnAppExit

        ' Even if we are prompting before closing the app, there are some events which don't give
        ' the user the option to not close the application and the best we can do in those cases
        ' is to just clean up and close.
        Select Case e.CloseReason
            Case CloseReason.None, CloseReason.FormOwnerClosing, CloseReason.ApplicationExitCall, CloseReason.MdiFormClosing, CloseReason.UserClosing
                bShowPrompt = Settings.ApplicationGroupFile.PromptOnAppExit
            Case CloseReason.TaskManagerClosing, CloseReason.WindowsShutDown
                bShowPrompt = False
        End Select

        ' Without a prompt the setting decides whether they may exit
        Dim shouldExit As Boolean = Settings.ApplicationGroupFile.PromptDefaultsToExit

        ' If we are going to prompt them (because the settings ask for it on this kind of close)
        ' then prompt them.
        If bShowPrompt Then
            ' Set the correct text
            Dim captionText As String = String.Format("Obamacare!", My.Application.Info.Version.ToString())
            Dim messageText As String = "Screw you." & vbNewLine & vbNewLine & "Now I work both yes and no! All votes!"

            ' Whatever they answer, set the flag to indicate whether we will allow them to close the app.
            shouldExit = (MessageBox.Show(messageText, captionText,
                                          Settings.ApplicationGroupFile.PromptDefaultBtn,
                                          Settings.ApplicationGroupFile.PromptIconType) = DialogResult.Yes)
        End If


        ' Pass on the flag to indicate whether the form should be closed.
        e.Cancel = Not shouldExit


    End Sub

    ''' <summary>
    ''' This runs only when closing was not cancelled in OnFormClosing.
    ''' </summary>
    Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
        MyBase.OnFormClosed(e)

        'unload all devices when the form is closing
        SaveWindowState()
        ' The managers are stopped before the form is disposed: disposing ends the message loop,
        ' and ShutdownApp still pumps the messages their last events send to this form.
        ShutdownApp()
        Me.Dispose()

    End Sub

    ''' <summary>
    ''' The saved window state is restored before the tray manager takes the form, and the
    ''' database and station managers are started once the window is up.
    ''' </summary>
    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)
        RestoreWindowState()
        _sysTrayManager = New MinToSysTrayMgr(Me) With {.Enabled = Me.MinimizeToSysTray}
        InitializeApplication()
    End Sub

    Protected Property KeepWindowOnTop() As Boolean
        Get
            ' The value lives in the form's TopMost, not in a field, so setting TopMost directly
            ' changes it without updating the checkbox.
            Return MyBase.TopMost
        End Get
        Set(value As Boolean)
            ' The guard stops the loop with chkKeepWindowOnTop: setting Checked raises
            ' KeepOnTopCheckChanged, which assigns this property again with an equal value and so
            ' returns at once.
            If value <> MyBase.TopMost Then
                MyBase.TopMost = value
                chkKeepWindowOnTop.Checked = Me.TopMost
            End If
        End Set
    End Property

    Protected Property MinimizeToSysTray() As Boolean
        Get
            Return _minimizeToSysTray
        End Get
        Set(value As Boolean)
            ' Same guard as KeepWindowOnTop. Without it, the checkbox sync and
            ' MinimizeToTrayCheckChanged would keep calling each other.
            If value <> _minimizeToSysTray Then
                _minimizeToSysTray = value

                ' The setting is always kept in _minimizeToSysTray. It reaches the tray manager only
                ' when one exists at the moment of the change.
                If _sysTrayManager IsNot Nothing Then _sysTrayManager.Enabled = _minimizeToSysTray
                chkMinimizeToSysTray.Checked = Me.MinimizeToSysTray
            End If
        End Set

    End Property

#Region " Main Menu handlers "

#Region " File Menu"

    Private Sub FileExit_Click(sender As Object, e As EventArgs)
        ' Closing the form goes through OnFormClosing, so the exit prompt still applies here.
        Me.Close()
    End Sub

#End Region

#Region " Edit Menu "
    Private Sub EditStations_Click(sender As Object, e As EventArgs)
        Using newFrm As frmEditStations = New frmEditStations()
            newFrm.ShowDialog()
            ' Flags are read after ShowDialog returns and before the Using block disposes the
            ' dialog. The list is re-ordered only when closing saved a new view order.
            If newFrm.StnViewOrderChanged Then
                LoadStationsFromConfig()
            End If
            ' The station manager reloads its list only when a station was added, edited or
            ' deleted, and its events then update this list. None runs after a start without the
            ' database.
            If newFrm.StnConfigChanged Then
                _systemManager?.UpdateStationList()
            End If
        End Using
    End Sub

    Private Sub Options_Click(sender As Object, e As EventArgs)
        Using newFrm As frmOptions = New frmOptions()
            newFrm.ShowDialog()
            ' A failed start is tried again once the options dialog closes: while the connection is
            ' down, or when it came back (e.g. through Edit Stations) after a start without it.
            If Not _dbManager.IsConnected OrElse _systemManager Is Nothing Then InitializeApplication()
        End Using
    End Sub

#End Region

#Region " View Menu "

#End Region

#Region " Help Menu "
    Private Sub ShowAbout_Click(sender As Object, e As EventArgs)
        frmAbout.ShowAboutBox()
    End Sub
#End Region

#Region " Options Menu "
    ''' <summary>
    ''' The checkbox is the UI side of KeepWindowOnTop. The property setter writes it back, so both
    ''' always agree.
    ''' </summary>
    Private Sub KeepOnTopCheckChanged(sender As Object, e As EventArgs) Handles chkKeepWindowOnTop.CheckedChanged
        KeepWindowOnTop = chkKeepWindowOnTop.Checked
    End Sub

    ''' <summary>
    ''' The checkbox is the UI side of MinimizeToSysTray and is kept in step by the property setter.
    ''' </summary>
    Private Sub MinimizeToTrayCheckChanged(sender As Object, e As EventArgs) Handles chkMinimizeToSysTray.CheckedChanged
        MinimizeToSysTray = chkMinimizeToSysTray.Checked
    End Sub
#End Region

#End Region

#Region " Methods "

#Region " Station Management Events "

    ''' <summary>
    ''' Handles updating the user interface object to reflect the latest removal of the station
    ''' The sole parameter is the information about the station which was removed from the list.
    ''' </summary>
    ''' <param name="theStation"></param>
    ''' <remarks>This method is used for Thread Safe Invocation to the main user interface</remarks>
    Private Sub OnStationRemoved(theStation As StationInfo)
        Try
            ' Invoke blocks the raising thread until this same method has run again on the UI
            ' thread. That run has its own Try, so an error in the UI update is logged there
            ' first.
            If Me.InvokeRequired Then
                ' We need to invoke to the correct thread in order to update the interface element
                Me.Invoke(New StationManager.StationUpdateDelegate(AddressOf OnStationRemoved), theStation)
            Else
                RemoveStationItem(theStation)
            End If
        Catch ex As Exception
            ' Log this error.
            Logger.Log(LogLevel.Error, "Error in the processing of the station event: {0}", ex)
            Logger.EndLog()
        End Try
    End Sub

    ''' <summary>
    ''' Handles updating the user interface object to reflect the latest addition of the station
    ''' The sole parameter is the information about the station which was just added to the mgr.
    ''' </summary>
    ''' <param name="theStation"></param>
    ''' <remarks>This method is used for Thread Safe Invocation to the main user interface</remarks>
    Private Sub OnStationChanged(theStation As StationInfo)
        Try
            If Me.InvokeRequired Then
                ' We need to invoke to the correct thread in order to update the interface element
                Me.Invoke(New StationManager.StationUpdateDelegate(AddressOf OnStationChanged), theStation)
            Else
                UpsertStationItem(theStation)
            End If
        Catch ex As Exception
            ' Log this error.
            Logger.Log(LogLevel.Error, "Error in the processing of the station event: {0}", ex)
            Logger.EndLog()
        End Try
    End Sub

    ''' <summary>
    ''' Handles updating the user interface object to reflect the latest update to the station
    ''' The sole parameter is the information about the station which was just added to the mgr.
    ''' </summary>
    ''' <param name="theStation"></param>
    ''' <remarks>This method is used for Thread Safe Invocation to the main user interface</remarks>
    Private Sub OnStationUpdated(theStation As StationInfo)
        Try
            If Me.InvokeRequired Then
                ' We need to invoke to the correct thread in order to update the interface element
                Me.Invoke(New StationManager.StationUpdateDelegate(AddressOf OnStationUpdated), theStation)
            Else
                UpsertStationItem(theStation)
            End If
        Catch ex As Exception
            ' Log this error.
            Logger.Log(LogLevel.Error, "Error in the processing of the station event: {0}", ex)
            Logger.EndLog()
        End Try
    End Sub

    ''' <summary>
    ''' Handles updating the user interface object to reflect the latest connections status changed for
    ''' The sole parameter is the information about the station which was just updated.
    ''' </summary>
    ''' <param name="theStation"></param>
    ''' <remarks>This method is used for Thread Safe Invocation to the main user interface</remarks>
    Private Sub OnConnectionStatusChanged(theStation As StationInfo)
        Try
            If Me.InvokeRequired Then
                ' We need to invoke to the correct thread in order to update the interface element
                Me.Invoke(New StationManager.StationConnectionStatusChangedDelegate(AddressOf OnConnectionStatusChanged), theStation)
            Else
                ' Update the control to reflect the latest change
                RefreshStationItem(theStation)
            End If
        Catch ex As Exception
            ' Log this error.
            Logger.Log(LogLevel.Error, "Error in the processing of the station event: {0}", ex)
            Logger.EndLog()
        End Try
    End Sub

    ''' <summary>
    ''' Handles updating the user interface object to reflect the latest connections status changed for
    ''' The sole parameter is the information about the station which was just updated.
    ''' </summary>
    ''' <param name="theStation"></param>
    ''' <remarks>This method is used for Thread Safe Invocation to the main user interface</remarks>
    Private Sub OnStationStatusChanged(theStation As StationInfo)
        Try
            If Me.InvokeRequired Then
                ' We need to invoke to the correct thread in order to update the interface element
                Me.Invoke(New StationManager.StationStatusChangedDelegate(AddressOf OnStationStatusChanged), theStation)
            Else
                ' Update the control to reflect the latest change
                UpdateStationStatus(theStation)
            End If
        Catch ex As Exception
            ' Log this error.
            Logger.Log(LogLevel.Error, "Error in the processing of the station event: {0}", ex)
            Logger.EndLog()
        End Try
    End Sub

#End Region

#End Region

    ''' <summary>
    ''' Initializes various components for the main form including events and the database
    ''' that is used to access the data
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitializeApplication()

        Logger.StartLog()

        Logger.Log(LogLevel.Debug, "Initializing the system ...",
                   My.Application.Info.Version.ToString(),
                   My.Application.Info.ProductName)

        ' Folders are ensured before the database is opened and before any station data is loaded.
        Settings.ApplicationGroupFile.EnsureDirectories() 'ensure we have access to the necessary system folders

        ' Initialize the connection to the database
        _dbManager = DBManager.GetInstance()
        _dbManager.OpenDatabase(ConnectionStrings.GetDefaultConnectionString(), 30)
        ' From here on the program's events are also written to the database's LogEvents table.
        If Not TypeOf Logger.NALog Is DBEventLogger Then Logger.NALog = New DBEventLogger(Logger.NALog)

        ' The label shows the outcome either way, so a failed open is visible even though nothing
        ' below runs.
        SetStatusLabel(tsslDatabaseStatus, "Database", _dbManager.IsConnected)

        ' With no connection no system manager is fetched and no handlers are attached, so no
        ' station events reach this form.
        If _dbManager.IsConnected Then
            ' We need to tell the system manager to load the data it needs from the databases associated with this app
            ' to load its main databases for access by all formsets.
            _systemManager = SystemManager.GetInstance()

            ' All handlers are attached before Load, so station events raised while Load runs
            ' already reach this form.
            AddHandler _systemManager.StationModified, AddressOf Me.OnStationUpdated

            AddHandler _systemManager.StationAdded, AddressOf Me.OnStationChanged
            AddHandler _systemManager.StationRemoved, AddressOf Me.OnStationRemoved
            AddHandler _systemManager.StationConnectionStatusChanged, AddressOf Me.OnConnectionStatusChanged
            AddHandler _systemManager.StationStatusChanged, AddressOf Me.OnStationStatusChanged

            ' Load runs only on a connected start, after the database status label has been set.
            _systemManager.Startup()
        End If

    End Sub

End Class
End Namespace
