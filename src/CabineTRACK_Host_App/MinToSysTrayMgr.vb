Namespace CabineTRACK_Host_App
Public Class MinToSysTrayMgr

#Region "Private Declarations"

    ''' <summary>
    ''' Responsible for the systray icon functionality
    ''' </summary>
    Private mSysTray As System.Windows.Forms.NotifyIcon

    ''' <summary>
    ''' Context menu displayed by clicking the right mouse button on the system tray icon.
    ''' </summary>
    Private mContextMenu As System.Windows.Forms.ContextMenuStrip

    ''' <summary>
    ''' Handle to the form instance managed for system tray functionality.
    ''' </summary>
    Private mParentForm As System.Windows.Forms.Form

    ''' <summary>
    ''' Tracks when the form is to be closed from the system tray context menu.
    ''' </summary>
    Private mContextMenuClose As Boolean

    ''' <summary>
    ''' Tracks whether system tray functionality is enabled.
    ''' </summary>
    Private mEnabled As Boolean

    ''' <summary>
    ''' Tracks whether the form should be minimized to the systray when it is closed
    ''' </summary>
    Private mMinimizeOnClose As Boolean

    ''' <summary>
    ''' Tracks whether the system tray icon should disappear when the form is made visible.
    ''' </summary>
    Private mHideIconOnShow As Boolean

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Default constructor.
    ''' </summary>
    Public Sub New()

        ' Initial state
        mContextMenuClose = False
        mEnabled = True
        mMinimizeOnClose = False
        mHideIconOnShow = False

        ' Setup Context Menu
        mContextMenu = New ContextMenuStrip

        ' Bold marks Show as the default action, the same one a double-click on the icon performs.
        Dim mnuItemShow As New ToolStripMenuItem(My.Resources.strShowHostApp, Nothing, New EventHandler(AddressOf mSysTrayShowHostApp_Click), "mnuItemShow")
        mnuItemShow.Font = New Font(mnuItemShow.Font, System.Drawing.FontStyle.Bold)
        mContextMenu.Items.Add(mnuItemShow)

        mContextMenu.Items.Add(My.Resources.strHideHostApp, Nothing, AddressOf mSysTrayHide_Click)

        ' Separator
        mContextMenu.Items.Add(New ToolStripSeparator)

        ' Exit
        mContextMenu.Items.Add(My.Resources.strExit, Nothing, AddressOf mSysTrayExit_Click)

        ' Setup System Tray Icon
        mSysTray = New NotifyIcon
        ' The icon stays blank until an Icon is set, and Install copies the form's icon if none
        ' has been set.
        mSysTray.Visible = True
        mSysTray.ContextMenuStrip = mContextMenu
        AddHandler mSysTray.DoubleClick, AddressOf mSysTrayIcon_DoubleClick

    End Sub

    ''' <summary>
    ''' Supports construction of instances with form assigning and click event assigning.
    ''' </summary>
    Public Sub New(ByVal Form As System.Windows.Forms.Form, Optional ByVal Enabled As Boolean = True)

        ' Initialize
        Me.New()

        ' Enable or disable - either way need to assign this for all ops to function
        ' Note this routine assigns form to be minimized
        Me.Install(Form, Enabled)

    End Sub

    ''' <summary>
    ''' Determines whether form is hidden or visible.
    ''' </summary>
    Public ReadOnly Property FormIsHidden() As Boolean
        Get
            ' With no form attached, this reports not hidden.
            If Not mParentForm Is Nothing Then
                Return Not mParentForm.Visible
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Determines whether form is currently minimized.
    ''' </summary>
    Public ReadOnly Property FormIsMinimized() As Boolean
        Get
            If Not mParentForm Is Nothing Then
                Return (mParentForm.WindowState = FormWindowState.Minimized)
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Determines whether some functionality of this class is enabled.
    ''' </summary>
    Public Property Enabled() As Boolean
        Get
            Return mEnabled
        End Get
        Set(ByVal value As Boolean)
            ' Re-setting the current value changes nothing.
            If value <> mEnabled Then
                ' mEnabled must change before HideForm runs, because HideForm does nothing while
                ' disabled.
                mEnabled = value
                mSysTray.Visible = mEnabled
                If mEnabled And Me.FormIsMinimized Then
                    Me.HideForm()
                ElseIf Not mEnabled And Me.FormIsHidden Then
                    Me.ShowForm()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Icon displayed in the systray balloon.
    ''' </summary>
    Public Property BalloonTipIcon() As System.Windows.Forms.ToolTipIcon
        Get
            Return mSysTray.BalloonTipIcon
        End Get
        Set(ByVal value As System.Windows.Forms.ToolTipIcon)
            mSysTray.BalloonTipIcon = value
        End Set
    End Property

    ''' <summary>
    ''' Custom text for the systray balloon.
    ''' </summary>
    Public Property BalloonTipText() As String
        Get
            Return mSysTray.BalloonTipText
        End Get
        Set(ByVal value As String)
            mSysTray.BalloonTipText = value
        End Set
    End Property

    ''' <summary>
    ''' Custom title for the systray balloon.
    ''' </summary>
    Public Property BalloonTipTitle() As String
        Get
            Return mSysTray.BalloonTipTitle
        End Get
        Set(ByVal value As String)
            mSysTray.BalloonTipTitle = value
        End Set
    End Property

    ''' <summary>
    ''' Custom icon to be displayed in the system tray.
    ''' </summary>
    Public Property Icon() As System.Drawing.Icon
        Get
            Return mSysTray.Icon
        End Get
        Set(ByVal value As System.Drawing.Icon)
            mSysTray.Icon = value
        End Set
    End Property

    ''' <summary>
    ''' Whether MinimizeToSysTrayOnClose is enabled
    ''' </summary>
    Public Property MinimizeOnClose As Boolean
        Get
            Return Me.mMinimizeOnClose
        End Get
        Set(value As Boolean)
            mMinimizeOnClose = value
        End Set
    End Property

    ''' <summary>
    ''' Whether MinToSysTrayHideIconOnShow is enabled
    ''' </summary>
    Public Property HideIconOnShow As Boolean
        Get
            Return Me.mHideIconOnShow
        End Get
        Set(value As Boolean)
            mHideIconOnShow = value
        End Set
    End Property

    ''' <summary>
    ''' Tooltip text to be displayed over the system tray icon.
    ''' </summary>
    Public Property Text() As String
        Get
            Return mSysTray.Text
        End Get
        Set(ByVal value As String)
            mSysTray.Text = value
        End Set
    End Property

#End Region

#Region "Public Routines"

    ''' <summary>
    ''' Routine to do all the populating of the system tray and its operations.
    ''' </summary>
    Public Sub Install(ByVal Form As System.Windows.Forms.Form, Optional ByVal EnabledOnInstall As Boolean = True)

        If Form Is Nothing Then
            Exit Sub
        End If

        ' Assign mParentForm
        mParentForm = Form

        ' Reassign handler to the form's closed and closing events -- may have been handled elsewhere.
        AddHandler mParentForm.FormClosed, AddressOf Me.mParentForm_FormClosed
        ' Each call adds these handlers again, so installing twice on the same form raises each
        ' event twice.
        AddHandler mParentForm.FormClosing, AddressOf Me.mParentForm_FormClosing

        ' Reassign handler to the form's resize event
        AddHandler mParentForm.Resize, AddressOf Me.mParentForm_Resize

        ' If no icon set as this time, assign one from the form for convenience.
        ' User may change if desired.
        If mSysTray.Icon Is Nothing Then
            mSysTray.Icon = mParentForm.Icon
        End If

        ' If the icon text has not been assigned in code or a previous call to 
        ' this routine, build it from the form's text.
        If String.IsNullOrEmpty(mSysTray.Text) Then
            ' The form caption is used as a format string, so a "{0}" in it becomes the product
            ' name. A caption without placeholders is used as is.
            mSysTray.Text = String.Format(mParentForm.Text, My.Application.Info.ProductName)
        End If

        ' Enable functionality if requested
        mEnabled = EnabledOnInstall
        mSysTray.Visible = EnabledOnInstall

        ' Show or Hide form depending on current window state.
        If mParentForm.WindowState = FormWindowState.Minimized Then
            ' This brings the form in line with the icon state: a form installed while minimized
            ' goes straight to the tray.
            Me.HideForm()
        Else
            Me.ShowForm()
        End If

    End Sub

    ''' <summary>
    ''' Removes the system tray icon and event handlers from the form.
    ''' </summary>
    Public Sub Uninstall()

        ' Disable the class' functionality
        mEnabled = False
        ' The form keeps its current visibility, and ShowForm and HideForm do nothing once the
        ' reference below is cleared.
        mSysTray.Visible = False

        ' Reset parent form if its assigned.  
        ' Reassign handlers
        If Not mParentForm Is Nothing Then

            ' Remove handler
            RemoveHandler mParentForm.FormClosed, AddressOf Me.mParentForm_FormClosed
            RemoveHandler mParentForm.FormClosing, AddressOf Me.mParentForm_FormClosing

            ' Remove handler
            RemoveHandler mParentForm.Resize, AddressOf Me.mParentForm_Resize

            ' Clear 
            mParentForm = Nothing

        End If

    End Sub

    ''' <summary>
    ''' Unhides and activates the parent form.
    ''' This is the centralized method to accomplish this exact operation.
    ''' </summary>
    Public Sub ShowForm()

        ' Need to check mParentForm for nothing, since it might already have been 
        ' released.
        If mParentForm Is Nothing Then
            Exit Sub
        End If

        ' First show the form if it is hidden
        If Not mParentForm.Visible Then
            ' Visible is set before WindowState so the Resize raised by the restore sees a visible
            ' form and does not call ShowForm again.
            mParentForm.Visible = True
            mParentForm.Activate()
        End If

        ' Restore it if it was minimized to tray
        If mParentForm.WindowState = FormWindowState.Minimized Then
            mParentForm.WindowState = FormWindowState.Normal
        End If

        ' Hide the icon if desired
        mSysTray.Visible = mEnabled AndAlso Not mHideIconOnShow

    End Sub

    ''' <summary>
    ''' Hides the parent form.
    ''' This is the centralized method to accomplish this exact operation.
    ''' </summary>
    Public Sub HideForm()

        ' Need to check mParentForm for nothing, since it might already have been 
        ' released.
        If mParentForm Is Nothing OrElse Not mEnabled Then
            ' While disabled there is no tray icon, so hiding the form would leave nothing to
            ' restore it from.
            Exit Sub
        End If

        ' Minimize it if it isn't already
        If mParentForm.WindowState <> FormWindowState.Minimized Then
            ' Setting WindowState can raise Resize, and that handler calls back into this method.
            ' The Visible check below keeps the second pass from hiding the form twice.
            mParentForm.WindowState = FormWindowState.Minimized
        End If

        ' Hide the form if its visible
        If mParentForm.Visible Then
            mParentForm.Visible = False
            mParentForm.Activate()
        End If

        ' Show the icon
        mSysTray.Visible = mEnabled

    End Sub

    ''' <summary>
    ''' Displays a balloon tip in the systray until Timeout is met or balloon is clicked,
    ''' with the properties previously set pertaining to it.
    ''' </summary>
    ''' <remarks>Permissible timeout values are between 10000 and 30000 milliseconds</remarks>
    Public Sub ShowBalloonTip(ByVal Timeout As Integer)
        ' NotifyIcon rejects this overload while BalloonTipText is empty, so set the text first.
        mSysTray.ShowBalloonTip(Timeout)
    End Sub

    ''' <summary>
    ''' Displays a balloon tip in the systray until Timeout is met or balloon is clicked,
    ''' with the supplied properties
    ''' </summary>
    ''' <remarks>Permissible timeout values are between 10000 and 30000 milliseconds</remarks>
    Public Sub ShowBalloonTip(ByVal Timeout As Integer, ByVal TipTitle As String, TipText As String, TipIcon As ToolTipIcon)
        mSysTray.ShowBalloonTip(Timeout, TipTitle, TipText, TipIcon)
    End Sub

#End Region

#Region "Form Control Events"

    ''' <summary>
    ''' Maintains visual state when the form is 
    ''' resized from the Maximize button or by double-clicking the
    ''' form's header bar.
    ''' </summary>
    ''' <remarks>Only acts when class is enabled.</remarks>
    Private Sub mParentForm_Resize(ByVal sender As Object, ByVal e As EventArgs)

        ' Minimize to tray - only do so
        ' for the parent form that has been assigned.
        If sender Is mParentForm Then
            ' Both branches defer to ShowForm or HideForm, so every path ends in the same form and
            ' icon state.
            If mEnabled Then

                Dim state As FormWindowState = mParentForm.WindowState
                If state = FormWindowState.Minimized Then

                    ' Should always be visible here or minimized wouldn't be the
                    ' active window state.  Just need to hide it
                    If mParentForm.Visible Then
                        ' Already hidden means HideForm caused this resize, and re-entering it is
                        ' skipped.
                        Me.HideForm()
                    End If

                ElseIf Not mParentForm.Visible Then

                    ' The form should be shown at this point.
                    ' Make virtually all state changes only in ShowForm
                    ' as the mSysTrayShowHostApp_Click and this event handler
                    ' use only it, resulting in the same end UI state.
                    Me.ShowForm()

                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Event handler to track when minimize to system tray is set and
    ''' user clicks the form closing button.
    ''' </summary>
    Private Sub mParentForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)

        ' Minimize to tray if closing doesn't come from the context menu.
        ' User would have clicked outside the context menu to close the form.
        ' Context menu Handled by mSysTrayExit_Click.  Follow the comments there.
        If sender Is mParentForm Then
            ' Only a user close from the title bar or the system menu is turned into hiding. A
            ' shutdown or a close from code goes ahead. The Exit menu sets mContextMenuClose so
            ' that its own close goes ahead too.
            If e.CloseReason = CloseReason.UserClosing AndAlso Me.mMinimizeOnClose AndAlso Not mContextMenuClose Then

                ' Hide parent form and icon
                Me.HideForm()

                ' Stop closing event.
                e.Cancel = True

            End If
        End If
    End Sub

    ''' <summary>
    ''' Makes sure all references are removed to the parent form.
    ''' </summary>
    Private Sub mParentForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)

        ' Set handle to nothing.
        If sender Is mParentForm Then
            ' Clears the form reference and removes the handlers so this manager no longer acts on
            ' a closed form.
            Me.Uninstall()
        End If

    End Sub

#End Region

#Region "Menu Handlers"

    ''' <summary>
    ''' Close the parent form from the systray menu
    ''' </summary>
    Private Sub mSysTrayExit_Click(ByVal sender As Object, ByVal e As EventArgs)

        ' Close raises FormClosing and FormClosed before it returns. That is why the flag is set
        ' before the call and reset after it. If the close is cancelled elsewhere, the reset lets
        ' a later title-bar close hide the form again.
        If Not mParentForm Is Nothing Then

            ' Note that mContextMenuClose is public for the scope of this class.  the parent form
            ' can check it during the closing event so as to minimize to tray or not
            ' based on the current value.
            mContextMenuClose = True

            ' Close the form.
            mParentForm.Close()

            ' Set back to false.  The close event will fire if a user attempts to close the form from 
            ' outside the context menu with mContextMenuClose as a previously set value of True.
            mContextMenuClose = False

        End If

    End Sub

    ''' <summary>
    ''' Restore parent form to full visible if hidden or minimized.
    ''' </summary>
    Private Sub mSysTrayShowHostApp_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.ShowForm()
    End Sub

    ''' <summary>
    ''' Hides the parent form to the system tray.
    ''' </summary>
    Private Sub mSysTrayHide_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.HideForm()
    End Sub

    ''' <summary>
    ''' Default handler assigned to the system tray double click event.
    ''' </summary>
    Private Sub mSysTrayIcon_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Shows the parent form.
        Me.ShowForm()

    End Sub

#End Region


End Class

End Namespace
