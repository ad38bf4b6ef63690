' Keeps the station ListView in step with station data, one row per station, looked up by station
' name through FindItemByText. UpsertStationItem either refills an existing row or adds a new one.
' Adding re-applies the configured row order from App.Configuration. FillStationItem writes the
' configuration columns, then the line indicator, then either the three status cells in green or
' red, or grey blanks when the station is offline. ShutdownApp waits briefly for the system
' manager before disposing the database manager, and FindStationIndex scans rows by their
' station-ID text.
Option Strict On
Option Explicit On
Option Infer On

#Region " Imports "

Imports System.ComponentModel
Imports RenleTro
Imports RenleTro.Threading

#End Region

Namespace CabineTRACK_Host_App
    Partial Public Class frmMain
        Inherits Form

#Region " Event Declarations "

#End Region

#Region " Private Fields "

#End Region

#Region " Constants "

        ''' <summary>
        ''' Shared by the line cell and the reader-health cell, so both show the same word when
        ''' healthy.
        ''' </summary>
        Private Const IsHealthyText As String = "OK"
        Private Const StatusNotHealthyText As String = "Fault"
        Private Const IsActiveText As String = "Enabled"
        Private Const IsInactiveText As String = "Disabled"
        Private Const IsRunningText As String = "Running"
        Private Const IsNotRunningText As String = "Stopped"

#End Region

#Region " Stop Signal "

        ''' <summary>
        ''' The wait result only decides whether a debug message is logged; _dbManager is disposed
        ''' whether or not the system manager stopped within 500 ms.
        ''' </summary>
        Private Sub ShutdownApp()

            Const maxWaittime = 500

            'Put .Dispose() calls here...
            If Not ThreadManager.WaitAll(maxWaittime, New ThreadManager() {_systemManager}) Then
                Logger.Write(Logger.LogLevel.Debug, "frmMain.ThreadManagerStopSignalHandler() - One or more managers did not stop after '{0}' milliseconds.", maxWaittime)
            End If

            ' The null-conditional call skips disposal when no database manager was ever created.
            _dbManager?.Dispose()

            ' Processes pending window messages before returning, so queued UI work can run during
            ' shutdown.
            Application.DoEvents()
        End Sub

#End Region

#Region " Database Station List Population "

        Private Sub AddStationItem(station As StationInfo)

            ' The upper bound is Count - 1, so seven columns give seven empty strings. The row
            ' then has a subitem for every column index that the setters below address.
            Dim sn As String() = New String(Me.lsvStations.Columns.Count - 1) {}
            Dim i As New ListViewItem(sn)
            ' Without this, the ListView paints every cell with the row's own colors, and the
            ' per-cell green, red and grey styling would not show.
            i.UseItemStyleForSubItems = False

            FillStationItem(i, station)

            Me.SuspendLayout()
            Me.lsvStations.Items.Add(i)
            ' The order is re-applied after every add. A newly added station named in the order
            ' setting moves to its slot; an unlisted one stays at the bottom.
            LoadStationsFromConfig()
            Me.ResumeLayout()
        End Sub

        Private Sub UpsertStationItem(station As StationInfo)
            Dim i As ListViewItem = FindItemByText(station.Name)

            If i IsNot Nothing Then
                FillStationItem(i, station)   'Update it.
            Else
                AddStationItem(station)        'Not there so Populate it.
            End If
        End Sub

        ''' <summary>
        ''' A station with no matching row is ignored.
        ''' </summary>
        Private Sub RemoveStationItem(station As StationInfo)
            Dim i As ListViewItem = FindItemByText(station.Name)

            If i IsNot Nothing Then
                Me.lsvStations.Items.Remove(i)
            End If
        End Sub

        ''' <summary>
        ''' Unlike FillStationItem, this leaves the name, location and ID columns untouched and only
        ''' redraws the line and status cells.
        ''' </summary>
        Private Sub RefreshStationItem(station As StationInfo)
            Dim i As ListViewItem = FindItemByText(station.Name)

            If i IsNot Nothing Then
                SetStationCheckState(i, station.IsOnLine)

                If station.IsOnLine Then
                    ApplyStationStatus(i, station.StnStatus)
                Else
                    MarkStationOffline(i)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Only the three status cells change; the line indicator is not reset here, even for an
        ''' offline station.
        ''' </summary>
        Private Sub UpdateStationStatus(station As StationInfo)
            Dim i As ListViewItem = FindItemByText(station.Name)

            If i IsNot Nothing Then
                ApplyStationStatus(i, station.StnStatus)
            End If
        End Sub

        ''' <summary>
        ''' The configuration columns are written first, so the row is fully populated before its
        ''' status is styled.
        ''' </summary>
        Private Sub FillStationItem(lvItem As ListViewItem, station As StationInfo)

            SetStationConfigColumns(lvItem, station.StnConfig)
            SetStationCheckState(lvItem, station.IsOnLine)

            If station.IsOnLine Then
                ApplyStationStatus(lvItem, station.StnStatus)
            Else
                MarkStationOffline(lvItem)
            End If
        End Sub

        Private Sub SetStationConfigColumns(lvItem As ListViewItem, sCfg As StationConfig)

            ' With no configuration, the name, location and ID cells keep whatever text they
            ' already have.
            If sCfg IsNot Nothing Then
                'Config may not be loaded yet, will be updated when all of the station configurations are loaded.
                Me.SuspendLayout()

                ' A ListViewItem's Text is its first subitem, so both the row label and the name
                ' column receive the configured name.
                lvItem.Text = sCfg.Name
                lvItem.SubItems(clnStationName.Index).Text = sCfg.Name

                ' With an alias, the name cell is black on white and the row gets an alias
                ' tooltip. Without one, the colors are inverted and the tooltip is cleared.
                If Not String.IsNullOrWhiteSpace(sCfg.StationAlias) Then
                    lvItem.SubItems(clnStationName.Index).ForeColor = Color.Black
                    lvItem.SubItems(clnStationName.Index).BackColor = Color.White
                    lvItem.ToolTipText = String.Format(DisplayProperties.StationAliasFormat, sCfg.StationAlias)
                Else
                    lvItem.SubItems(clnStationName.Index).ForeColor = Color.White
                    lvItem.SubItems(clnStationName.Index).BackColor = Color.Black
                    lvItem.ToolTipText = Nothing
                End If
                lvItem.SubItems(clnLocation.Index).Text = sCfg.Description

                ' FindStationIndex matches against this text, so it finds rows by sCfg.ToString
                ' rather than by name.
                lvItem.SubItems(clnStationID.Index).Text = sCfg.ToString
                Me.ResumeLayout()
            End If
        End Sub

        ''' <summary>
        ''' Callers pass IsOnLine. True shows "OK" on light green; false shows "Fault" on red.
        ''' </summary>
        Private Sub SetStationCheckState(lvItem As ListViewItem, isEnabled As Boolean)
            Me.SuspendLayout()

            If isEnabled Then
                ApplySubItemStyle(lvItem.SubItems(clnLine.Index), IsHealthyText, Color.Black, Color.LightGreen)
            Else
                ApplySubItemStyle(lvItem.SubItems(clnLine.Index), StatusNotHealthyText, Color.White, Color.Red)
            End If

            Me.ResumeLayout()
        End Sub

        Private Sub ApplyStationStatus(lvItem As ListViewItem, stnStatus As StationStatus)
            Me.SuspendLayout()

            ' A missing status is drawn as StationStatus.Idle, so the three cells always get a
            ' text and colors.
            If stnStatus Is Nothing Then
                stnStatus = StationStatus.Idle
            End If

            If stnStatus.IsEnabled Then
                ApplySubItemStyle(lvItem.SubItems(clnIsEnabled.Index), IsActiveText, Color.Black, Color.LightGreen)
            Else
                ApplySubItemStyle(lvItem.SubItems(clnIsEnabled.Index), IsInactiveText, Color.White, Color.Red)
            End If

            If stnStatus.IsRunning Then
                ApplySubItemStyle(lvItem.SubItems(clnIsRunning.Index), IsRunningText, Color.Black, Color.LightGreen)
            Else
                ApplySubItemStyle(lvItem.SubItems(clnIsRunning.Index), IsNotRunningText, Color.White, Color.Red)
            End If

            If stnStatus.ReaderIsOnLine Then
                ApplySubItemStyle(lvItem.SubItems(clnHealth.Index), IsHealthyText, Color.Black, Color.LightGreen)
            Else
                ApplySubItemStyle(lvItem.SubItems(clnHealth.Index), StatusNotHealthyText, Color.White, Color.Red)
            End If

            Me.ResumeLayout()
        End Sub

        Private Sub MarkStationOffline(lvItem As ListViewItem)
            Me.SuspendLayout()

            ' Passing Nothing as the text blanks each status cell, and the grey background marks
            ' its state as unknown.
            ApplySubItemStyle(lvItem.SubItems(clnIsEnabled.Index), Nothing, Color.Black, Color.LightGray)
            ApplySubItemStyle(lvItem.SubItems(clnIsRunning.Index), Nothing, Color.Black, Color.LightGray)
            ApplySubItemStyle(lvItem.SubItems(clnHealth.Index), Nothing, Color.Black, Color.LightGray)

            Me.ResumeLayout()
        End Sub

        Private Sub LoadStationsFromConfig()
            Me.SuspendLayout()

            Dim stationOrder As String = App.Configuration.StationViewOrder
            ' Entries are station names separated by line feeds, and empty entries are dropped. IDs with
            ' no matching item are skipped without taking a slot. Listed stations move to the top
            ' in the configured order, and unlisted ones keep their relative order after them.
            ' Example: order "B" & vbLf & "A" with items A, B, C gives B, A, C.
            Dim stationIds As New List(Of String)(stationOrder.Split(New Char() {ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries))
            ' Counts the rows already placed at the top. Each listed station is inserted just
            ' after them.
            Dim insertIndex As Integer = 0

            For i As Integer = 0 To stationIds.Count - 1
                Dim stationId As String = stationIds(i)
                Dim item As ListViewItem = FindItemByText(stationId)

                If item IsNot Nothing Then
                    ' The item must be removed before it is inserted. For example, B at index 1
                    ' with insertIndex 0 is removed, then inserted at 0, giving B, A, C.
                    Me.lsvStations.Items.Remove(item)
                    Me.lsvStations.Items.Insert(insertIndex, item)
                    insertIndex += 1
                End If
            Next

            Me.ResumeLayout()
        End Sub

#End Region

#Region " Startup Tab Handlers "

#End Region

#Region " Station Lookup "

        ''' <summary>
        ''' Compares each row's station-ID text with the argument, both trimmed and without regard
        ''' to case. Returns the first matching index, or -1. For example, " st01 " matches "ST01".
        ''' </summary>
        Private Function FindStationIndex(stationCodeOrName As String) As Integer

            For i As Integer = 0 To Me.lsvStations.Items.Count - 1
                If String.Compare(Me.lsvStations.Items(i).SubItems(clnStationID.Index).Text.Trim(), stationCodeOrName.Trim(), True) = 0 Then
                    Return i
                End If
            Next

            Return -1
        End Function


#End Region

    End Class
End Namespace
