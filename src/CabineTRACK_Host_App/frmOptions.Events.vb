Imports System.Data.SqlClient
Imports System.Net.Mail

Namespace CabineTRACK_Host_App
Public Class frmOptions
    Private m_pnlShowing As Panel
    Private m_originalCabineTRACKDbConnStr As String

#Region "Form Overrides"
    '-----------------------------------------------------------------------------------
    ' frmOptions::OnLoad
    '
    ' PURPOSE: Initialise the form when it loads, but before it is visible to the user.
    '-----------------------------------------------------------------------------------
    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)

        ' initialise the controls from the saved options
        Call InitialiseControls()

        ' hide all the option panels until one is selected
        For Each ctrlPanel As Control In Me.pnlOptions.Controls
            ' Every option panel fills pnlOptions and they overlap, so all must start hidden.
            ' ShowSelectedPanel then keeps exactly one visible.
            ctrlPanel.Hide()
        Next

        ' show or hide the database note
        Dim bShowDbNote As Boolean = My.Application.IsNetworkDeployed
        ' The note appears only when the application is installed through ClickOnce network
        ' deployment.
        Me.lblDbNoteLabel.Visible = bShowDbNote
        Me.lblDbNoteText.Visible = bShowDbNote

        ' flag that a panel isn't currently active.
        m_pnlShowing = Nothing

        ' select the first item and show its panel
        tvwOptions.SelectedNode = tvwOptions.Nodes(0)
        ' Setting SelectedNode may already have raised AfterSelect and shown this panel. If so,
        ' the Equals check makes this call do nothing.
        Call ShowSelectedPanel(tvwOptions.Nodes(0))

        tvwOptions.Focus()
    End Sub
#End Region

#Region "Private Implementation"
    '-----------------------------------------------------------------------------------------
    ' frmOptions::tvwOptions_AfterSelect
    '
    ' PURPOSE: This event will get called when an item has been selected from the tree view.
    '          Show the relevant panel, if there is one.
    '-----------------------------------------------------------------------------------------
    Private Sub tvwOptions_AfterSelect(ByVal sender As Object, _
                                        ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwOptions.AfterSelect
        Call ShowSelectedPanel(e.Node)
    End Sub

    '-----------------------------------------------------------------------
    ' frmOptions::btnTestCabineTRACKDbConnStr_Click
    '
    ' PURPOSE: Test the CabineTRACK database connection string.
    '-----------------------------------------------------------------------
    Private Sub btnTestCabineTRACKDbConnStr_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnTestCabineTRACKDbConnStr.Click
        ' The test runs on the UI thread, so disabling the button blocks repeat clicks while it
        ' waits. TestDbConnection catches every exception, so the button is always re-enabled.
        Me.btnTestCabineTRACKDbConnStr.Enabled = False

        Call CheckCabineTRACKDatabaseIsOnline()

        Me.btnTestCabineTRACKDbConnStr.Enabled = True
    End Sub

    '-----------------------------------------------------------------------
    ' frmOptions::btnSendTestEmail_Click
    '
    ' PURPOSE: Send a test email with the current settings.
    '-----------------------------------------------------------------------
    Private Sub btnSendTestEmail_Click(sender As Object, e As EventArgs) Handles btnSendTestEmail.Click
        Me.Cursor = Cursors.WaitCursor
        ' TestSendEmail catches every exception, so the cursor and button are always restored.
        Me.btnSendTestEmail.Enabled = False

        Call TestSendEmail()

        Me.btnSendTestEmail.Enabled = True
        Me.Cursor = Cursors.Default
    End Sub

    '-----------------------------------------------------------------------
    ' frmOptions::chkEnableEmailNotifications_CheckedChanged
    '
    ' PURPOSE: Enable the email controls to match the check box.
    '-----------------------------------------------------------------------
    Private Sub chkEnableEmailNotifications_CheckedChanged(sender As Object, e As EventArgs) Handles chkEnableEmailNotifications.CheckedChanged
        Call EnableEmailControls()
    End Sub

    '-----------------------------------------------------------------------------------------
    ' frmOptions::btnOK_Click
    '
    ' PURPOSE: Save the changes and close the window.
    '-----------------------------------------------------------------------------------------
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' When the user declines, nothing is saved and the dialog stays open.
        If (isOKToSaveChanges()) Then
            Call SaveChanges()

            ' close the window
            Me.Close()
        End If
    End Sub

    '-----------------------------------------------------------------------
    ' frmOptions::btnCancel_Click
    '
    ' PURPOSE: Close the window without saving.
    '-----------------------------------------------------------------------
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' close the window
        Me.Close()
    End Sub

    '-----------------------------------------------------------------------------------------
    ' frmOptions::InitialiseControls
    '
    ' PURPOSE: Initialise the controls on screen from the saved options.
    '-----------------------------------------------------------------------------------------
    Private Sub InitialiseControls()
        Me.txtCabineTRACKDbConnStr.Text = COptions.GetInstance.CabineTRACKDbConnStr.Trim()
        ' This is the baseline for the untested-change check. It holds the trimmed value so it
        ' compares like for like with the trimmed text box.
        m_originalCabineTRACKDbConnStr = Me.txtCabineTRACKDbConnStr.Text

        Me.chkEnableEmailNotifications.Checked = COptions.GetInstance.IsEmailNotificationsEnabled
        Me.txtSMTPServerName.Text = COptions.GetInstance.SMTPServerName.Trim()
        Me.txtFromAddress.Text = COptions.GetInstance.FromAddress.Trim()
        Me.txtToAddress.Text = COptions.GetInstance.ToAddress.Trim()
        Me.txtSubject.Text = COptions.GetInstance.EmailSubject.Trim()

        ' Setting Checked above raises CheckedChanged only when the value changes. This call also
        ' covers the case where it stayed the same.
        Call EnableEmailControls()
    End Sub

    '-----------------------------------------------------------------------------------------
    ' frmOptions::isOKToSaveChanges
    '
    ' PURPOSE: Ask the user before saving a database connection that has not been tested.
    '-----------------------------------------------------------------------------------------
    Private Function isOKToSaveChanges() As Boolean
        ' Both sides are trimmed and compared ignoring case, so whitespace or case changes alone
        ' never trigger the prompt. After a successful test the baseline is the tested string, so
        ' saving it does not prompt. Any edit after that test prompts again.
        If String.Compare(Me.txtCabineTRACKDbConnStr.Text.Trim(), m_originalCabineTRACKDbConnStr, True) <> 0 Then
            If MsgBox("The CabineTRACK database connection has changed but has not been tested successfully. Do you want to save the changes anyway?", _
                      MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Confirm Database Connection") <> MsgBoxResult.Yes Then
                ' Selecting the node raises AfterSelect, which brings the database panel forward
                ' so the focused text box is visible.
                tvwOptions.SelectedNode = tvwOptions.Nodes("tvnDatabase")
                Me.txtCabineTRACKDbConnStr.Focus()
                Return False
            End If
        End If

        Return True
    End Function

    '-----------------------------------------------------------------------------------------
    ' frmOptions::SaveChanges
    '
    ' PURPOSE: Store the options from the screen.
    '-----------------------------------------------------------------------------------------
    Private Sub SaveChanges()
        ' Email settings are stored even when notifications are disabled, so they survive being
        ' switched off and on.
        COptions.GetInstance.CabineTRACKDbConnStr = Me.txtCabineTRACKDbConnStr.Text.Trim()
        COptions.GetInstance.IsEmailNotificationsEnabled = Me.chkEnableEmailNotifications.Checked
        COptions.GetInstance.SMTPServerName = Me.txtSMTPServerName.Text.Trim()
        COptions.GetInstance.FromAddress = Me.txtFromAddress.Text.Trim()
        COptions.GetInstance.ToAddress = Me.txtToAddress.Text.Trim()
        COptions.GetInstance.EmailSubject = Me.txtSubject.Text.Trim()
        COptions.GetInstance.Save()
    End Sub

    '-----------------------------------------------------------------------
    ' frmOptions::CheckCabineTRACKDatabaseIsOnline
    '
    ' PURPOSE: Test the connection and remember it when it succeeds.
    '-----------------------------------------------------------------------
    Private Sub CheckCabineTRACKDatabaseIsOnline()
        Dim sConnStr As String = Me.txtCabineTRACKDbConnStr.Text.Trim()

        If TestDbConnection(sConnStr) Then
            ' Only a successful test moves the baseline. isOKToSaveChanges then treats this string
            ' as tested.
            m_originalCabineTRACKDbConnStr = sConnStr
        End If
    End Sub

    '-----------------------------------------------------------------------
    ' frmOptions::TestDbConnection
    '
    ' PURPOSE: Open and close a connection, and report the result.
    '-----------------------------------------------------------------------
    Private Function TestDbConnection(ByVal p_sConnStr As String) As Boolean
        Try
            Using conn As New SqlConnection()
                ' A malformed string throws ArgumentException here, and it is reported by the
                ' general handler. A failed Open throws SqlException. Using disposes the
                ' connection in both cases.
                conn.ConnectionString = p_sConnStr
                conn.Open()
                conn.Close()
            End Using

            MsgBox("The connection to the database was successful.", MsgBoxStyle.Information, "Test Connection")
            Return True
        Catch exSql As SqlException
            MsgBox(exSql.Message, MsgBoxStyle.Critical, "Database Connection Failed")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Test Connection Failed")
        End Try

        Return False
    End Function

    '-----------------------------------------------------------------------------------------
    ' frmOptions::EnableEmailControls
    '
    ' PURPOSE: Enable the email controls only when notifications are enabled.
    '-----------------------------------------------------------------------------------------
    Private Sub EnableEmailControls()
        Me.lblFromAddress.Enabled = Me.chkEnableEmailNotifications.Checked
        Me.txtFromAddress.Enabled = Me.chkEnableEmailNotifications.Checked
        Me.lblToAddress.Enabled = Me.chkEnableEmailNotifications.Checked
        Me.txtToAddress.Enabled = Me.chkEnableEmailNotifications.Checked
        Me.lblSMTPServerName.Enabled = Me.chkEnableEmailNotifications.Checked
        Me.txtSMTPServerName.Enabled = Me.chkEnableEmailNotifications.Checked
        Me.lblSubject.Enabled = Me.chkEnableEmailNotifications.Checked
        Me.txtSubject.Enabled = Me.chkEnableEmailNotifications.Checked
    End Sub

    '-----------------------------------------------------------------------------------------
    ' frmOptions::TestSendEmail
    '
    ' PURPOSE: Send a test email with the settings on screen.
    '-----------------------------------------------------------------------------------------
    Private Sub TestSendEmail()
        Dim smtpServer As String = txtSMTPServerName.Text.Trim()
        Dim from As String = txtFromAddress.Text.Trim()
        Dim recpt As String = txtToAddress.Text.Trim()
        Dim subject As String = txtSubject.Text.Trim()
        Dim bodyText As String = "This is a test email sent from the CabineTRACK options screen."

        Try
            ' An empty or badly formed from or to address throws when the message is built, before
            ' anything is sent. The general handler reports it.
            Using message As New MailMessage(from, recpt, subject, bodyText), smtp As New SmtpClient(smtpServer)

                ' This sends the logon credentials of the Windows user running the host.
                smtp.Credentials = Net.CredentialCache.DefaultNetworkCredentials
                smtp.Send(message)
            End Using

            MsgBox("The test email was sent successfully.", MsgBoxStyle.OkOnly, "Send Test Email")
        Catch exSmtp As SmtpException
            MsgBox(exSmtp.Message, MsgBoxStyle.OkOnly, "Send Test Email Failed (SMTP)")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Send Test Email Failed")
        End Try
    End Sub

    '-----------------------------------------------------------------------------------------
    ' frmOptions::ShowSelectedPanel
    '
    ' PURPOSE: Show the panel that belongs to the node and hide the previous one.
    '-----------------------------------------------------------------------------------------
    Private Sub ShowSelectedPanel(ByVal p_node As TreeNode)
        ' Node names must be a three-letter prefix plus the panel's suffix. For example,
        ' "tvnDatabase" becomes "Database" and then "pnlDatabase". A node with no matching panel
        ' shows nothing.
        Dim sPanelName As String = "pnl" & p_node.Name.Substring(3)
        Dim pnlSelected As Panel = TryCast(FindControlByName(pnlOptions, sPanelName), Panel)

        If pnlSelected IsNot Nothing Then
            ' Reselecting the node of the panel already showing leaves the screen unchanged. On
            ' the first call m_pnlShowing is Nothing, so Equals is false.
            If Not pnlSelected.Equals(m_pnlShowing) Then
                ' hide the old panel
                If m_pnlShowing IsNot Nothing Then
                    m_pnlShowing.Hide()
                End If

                ' show the new one
                pnlSelected.Show()
                m_pnlShowing = pnlSelected

                ' For example, the "Database" node gives the title "Database Options".
                Me.lblOptionName.Text = p_node.Text & " Options"
            End If
        End If
    End Sub

    '-----------------------------------------------------------------------------------------
    ' frmOptions::FindControlByName
    '
    ' PURPOSE: Find a control by name among the children of a control, at any depth.
    '-----------------------------------------------------------------------------------------
    Private Function FindControlByName(topLevelControl As Control, name As String) As Control

        ' Direct children are searched before any nested level, so a shallower match wins; the top
        ' control itself is never compared.
        For Each c As Control In topLevelControl.Controls

            If c.Name = name Then Return c

        Next

        For Each c As Control In topLevelControl.Controls

            Dim temp As Control = FindControlByName(c, name)
            If temp IsNot Nothing Then Return temp

        Next

        Return Nothing

    End Function
#End Region
End Class
End Namespace
