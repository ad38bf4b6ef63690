' Turns the options form's database settings into connection strings, tests them and keeps the
' ones that work, and handles the highlighting of the option buttons panel. SQL Server settings
' (server, database, and either Windows or SQL login) or an ODBC DSN with credentials become a
' connection string. The save routines open and close a trial connection, and store the string in
' a form field only if that open succeeds. A button click resets the colour of every button in the
' panel, highlights the clicked one and passes it to SelectTab. Two helpers search the control
' tree recursively and format tab titles.
Imports System.Data.SqlClient
Imports RenleTro
Imports RenleTro.CabineTRACK.AWC
Imports RenleTro.CabineTRACK.AWC.Data
Imports System.Net.Mail
Imports RenleTro.CabineTRACK.CWS
Imports RenleTro.CabineTRACK.CWS.CWSBase
Imports RenleTro.Forms
Imports CabineTRACK_Host_App.CWSDevice
Imports System.Data.Odbc
Imports RenleTro.CabineTRACK.AWC.CustomDataGridViewCellTypes
Imports RenleTro.RFID.EPCglobal

Namespace CabineTRACK_Host_App
Partial Public Class frmOptions
    Inherits Form

#Region " Methods "


#Region " DB Level Testing "

    ''' <summary>
    ''' Checks all direct children first, then recurses into each child in order, returning the
    ''' first match found or Nothing when no control has that name.
    ''' </summary>
    Private Function FindControlByName(topLevelControl As Control, name As String) As Control

        For Each c As Control In topLevelControl.Controls

            If c.Name = name Then Return c

        Next

        For Each c As Control In topLevelControl.Controls

            Dim temp As Control = FindControlByName(c, name)
            If temp IsNot Nothing Then Return temp

        Next

        Return Nothing

    End Function

    Private Function GetTabPageTitle(tp As TabPage) As String

        ' Drops the first two characters of the tab name before formatting, so a page named
        ' "tpMain" yields "Main"; a name shorter than two characters throws.
        Return String.Format(My.Resources.Str_SQLOptions_Server_Text, tp.Name.Substring(2))
    End Function

    Private Sub OnButtonClick(sender As Object, e As EventArgs)

        ' If the sender is not a Button, TryCast gives Nothing, so the buttons are only reset and
        ' no tab is selected.
        WireButtonHandlers(TryCast(sender, Button))

    End Sub

    Private Sub WireButtonHandlers(btnSelected As Button)


        ' Every control in the panel must be a Button, or the loop throws InvalidCastException.
        For Each b As Button In pnlOptionButtons.Controls

            b.BackColor = SystemColors.Control

        Next

        If btnSelected IsNot Nothing Then
            btnSelected.BackColor = SystemColors.ControlLightLight
            SelectTab(btnSelected)
        End If
    End Sub

    Private Function BuildSqlConnectionString() As String

        Dim connStrBuilder As New SqlConnectionStringBuilder()

        connStrBuilder.WorkstationID = My.Computer.Name
        ' Waits up to 15 seconds for a connection to open.
        connStrBuilder.ConnectTimeout = 15
        connStrBuilder.DataSource = txtSQLOptions_Server.Text
        connStrBuilder.InitialCatalog = txtSQLOptions_Database.Text

        ' With the checkbox cleared, Windows integrated security is used and the username and
        ' password boxes are ignored.
        If Not chkSQLOptions_SqlAuth.Checked Then

            connStrBuilder.IntegratedSecurity = True

        Else
            connStrBuilder.IntegratedSecurity = False
            connStrBuilder.UserID = txtSQLOptions_Username.Text
            connStrBuilder.Password = txtSQLOptions_Password.Text
        End If

        Return connStrBuilder.ConnectionString

    End Function

    Private Function BuildOdbcConnectionString() As String

        Dim connStrBuilder As New OdbcConnectionStringBuilder()

        connStrBuilder.Dsn = cboODBCInstances.Text
        ' The keyword names come from resource strings rather than fixed literals.
        connStrBuilder.Add(My.Resources.Str_SQLOptions_Username_DefaultText, txtODBC_Username.Text)
        connStrBuilder.Add(My.Resources.Str_SQLOptions_Password_DefaultText, txtODBC_Password.Text)

        Return connStrBuilder.ConnectionString

    End Function

#End Region

#End Region

#Region " Event Handlers "

#Region " DB Level Testing "

    Private Sub SaveSqlConnection(connectionString As String)

        Dim connStr As String = connectionString

        Try
            Using conn As New SqlConnection()
                conn.ConnectionString = connStr
                ' Opening and closing at once only checks that the string works.
                conn.Open()
                conn.Close()
            End Using

            ' Reached only after a successful open, so a failing string leaves the stored value
            ' unchanged.
            _primaryPath = connStr
            Dim result As DialogResult = MessageBox.Show("", "", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch sqlEx As SqlException
            Dim result As DialogResult = MessageBox.Show(sqlEx.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Catch ex As Exception
            Dim result As DialogResult = MessageBox.Show(ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    Private Sub SaveOdbcConnection(connectionString As String)

        Dim connStr As String = connectionString

        Try
            Using conn As New OdbcConnection()
                conn.ConnectionString = connStr
                conn.Open()
                conn.Close()
            End Using

            ' As with the SQL path, the stored ODBC string changes only after a trial open
            ' succeeds.
            _odbcConnectionString = connStr
            MessageBox.Show("", "", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch sqlEx As SqlException
            Dim result As DialogResult = MessageBox.Show(sqlEx.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Catch ex As Exception
            Dim result As DialogResult = MessageBox.Show(ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub
#End Region

#End Region

End Class
End Namespace
