Imports RenleTro
Imports RenleTro.CabineTRACK.Lordezo
Imports RenleTro.RFID.EPCglobal
Imports App.Singletons

Namespace CabineTRACK_Host_App
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Scans every row and compares the station-name column exactly. Returns Nothing when no row
    ''' matches, so callers must check for it; if names repeat, the first matching row wins.
    ''' </summary>
    Private Function FindItemByText(ByVal stationName As String) As ListViewItem
        For Each item As ListViewItem In Me.lsvStations.Items
            If item.SubItems(clnStationName.Index).Text = stationName Then
                Return item
            End If
        Next
        Return Nothing
    End Function

    Private Sub SetStatusLabel(ByVal statusLabel As ToolStripStatusLabel, ByVal Status As String, ByVal connectedStatus As Boolean)
        ' Paired with CheckInvokeComplete at the end; keep every label update between the two
        ' calls.
        Me.CheckInvokeRequired()

        If connectedStatus Then
            statusLabel.Text = Status & StringTable.ReadString(10849)
            statusLabel.ForeColor = Color.Green
            statusLabel.BackColor = SystemColors.Control
            ' Cleared so the failure tooltip from a previous disconnect does not linger after
            ' reconnecting.
            statusLabel.ToolTipText = Nothing
            statusLabel.IsLink = EmbeddedBytes.ReadInt(3928) <> 0
        Else
            statusLabel.Text = Status & StringTable.ReadString(10876)
            statusLabel.ForeColor = Color.White
            statusLabel.BackColor = Color.Red
            statusLabel.ToolTipText = StringTable.ReadString(10905) & Status & StringTable.ReadString(11053)
            statusLabel.IsLink = EmbeddedBytes.ReadInt(3932) <> 0
        End If
        Me.Invalidate()
        Me.CheckInvokeComplete()

    End Sub

    ''' <summary>
    ''' Label updates must run on the form's thread.
    ''' </summary>
    Private Sub CheckInvokeRequired()
        If Me.InvokeRequired Then Throw New InvalidOperationException("Status labels are updated on the form's thread only.")
    End Sub

    Private Sub CheckInvokeComplete()
        Me.Update()
    End Sub

#Region " Saving/Restoring Window State "

    Protected Sub SaveWindowState()
        ' While maximized or minimized, Bounds describes that state, so RestoreBounds is stored to
        ' keep the normal-size rectangle.
        If Me.WindowState = FormWindowState.Normal Then
            App.Configuration.Bounds = Me.Bounds
        Else
            App.Configuration.Bounds = Me.RestoreBounds
        End If
        App.Configuration.WindowState = Me.WindowState
        App.Configuration.MinimizeToSysTray = Me.MinimizeToSysTray
        App.Configuration.KeepWindowOnTop = Me.KeepWindowOnTop
        App.Configuration.Write()
    End Sub

    Protected Sub RestoreWindowState()
        Dim winBounds As Rectangle = App.Configuration.Bounds
        ' An empty rectangle means nothing was saved yet, so the form keeps its designer bounds.
        If Not winBounds.IsEmpty Then
            Me.Bounds = App.Configuration.Bounds
        End If
        Me.Size = App.Configuration.Bounds.Size
        ' WindowState is applied last, after the geometry has been set.
        Me.WindowState = App.Configuration.WindowState
        Me.MinimizeToSysTray = App.Configuration.MinimizeToSysTray
        Me.KeepWindowOnTop = App.Configuration.KeepWindowOnTop
    End Sub

#End Region

    Private Shared Sub ApplySubItemStyle(ByVal Item As ListViewItem.ListViewSubItem, ByVal Value As String, ByVal Foreground As Color, ByVal Background As Color)
        Item.Text = Value
        Item.BackColor = Background
        Item.ForeColor = Foreground
    End Sub

End Class
End Namespace
