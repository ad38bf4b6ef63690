' Lists every station configuration from DBManager in a ListView and lets the user edit, add,
' delete and reorder them. Buttons, context-menu items and keyboard shortcuts all call the same
' Edit, Add, Delete and Move routines. Edits, additions and deletions go to the database at once
' and set mblnConfigChanged. Moves only rearrange the ListView rows. The row order is kept as
' newline-separated station names in App.Configuration.StationViewOrder, read in PopulateForm and
' written back in OnFormClosed, which sets mblnStnViewOrderChanged when the saved text changes.
Namespace CabineTRACK_Host_App
Public Class frmEditStations

    ''' <summary>
    ''' Assigned in OnLoad; every database call below relies on it, so none may run before the form
    ''' has loaded.
    ''' </summary>
    Private mridDB As DBManager
    ''' <summary>
    ''' Set by a successful edit, add or delete; it is never cleared again after OnLoad.
    ''' </summary>
    Private mblnConfigChanged As Boolean
    Private mblnStnViewOrderChanged As Boolean
    ''' <summary>
    ''' Captured on MouseDown because the DoubleClick event arguments carry no cursor position.
    ''' </summary>
    Private mintMouseXPos As Integer
    Private mintMouseYPos As Integer

    Public ReadOnly Property StnConfigChanged() As Boolean    'CTDB-88
        Get
            Return mblnConfigChanged
        End Get
    End Property

    Public ReadOnly Property StnViewOrderChanged() As Boolean    'CTDB-88
        Get
            Return mblnStnViewOrderChanged
        End Get
    End Property

    Public ReadOnly Property AnyChange() As Boolean    'CTDB-88
        Get
            ' Both flags are plain Booleans, so the non-short-circuit Or gives the same result as
            ' OrElse.
            Return mblnConfigChanged Or mblnStnViewOrderChanged
        End Get
    End Property


    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)

        ' The flags are reset before PopulateForm so that loading the list never counts as a
        ' change.
        mridDB = DBManager.GetInstance
        mblnConfigChanged = False       'CTDB-88
        mblnStnViewOrderChanged = False     'CTDB-88

        PopulateForm()

    End Sub

    ''' <summary>
    ''' The view order is saved however the form closes, whether by btnClose, the title bar or the
    ''' owner, so reordering needs no explicit save step.
    ''' </summary>
    Protected Overrides Sub OnFormClosed(ByVal e As System.Windows.Forms.FormClosedEventArgs)
        MyBase.OnFormClosed(e)

        'Persist the current view order of the stations.
        SaveStationViewOrder()

    End Sub


    Private Sub lvwStations_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwStations.SelectedIndexChanged
        DisplayControls()
    End Sub

    Private Sub lvwStations_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvwStations.MouseDown
        'Saves the location of the mouse in mintMouseXPos and mintMouseYPos when clicked. These are
        'required to find the item that is double-clicked.
        mintMouseXPos = e.X
        mintMouseYPos = e.Y
    End Sub

    Private Sub lvwStations_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwStations.DoubleClick
        ' Hit-testing the last click point stops a double-click on empty space from editing
        ' whichever row is still selected.
        If lvwStations.GetItemAt(mintMouseXPos, mintMouseYPos) IsNot Nothing Then
            EditStation()
        End If

    End Sub


    Private Sub lvwStations_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvwStations.KeyDown

        Select Case e.KeyCode

            Case Keys.Enter
                EditStation()
                e.Handled = True

            Case Keys.Delete
                DeleteStation()

            Case Keys.Insert
                AddStation()

            Case Keys.Up
                ' Only Ctrl+Up and Ctrl+Down reorder rows; plain arrow keys fall through to normal
                ' ListView selection movement.
                If (e.Modifiers And Keys.Control) <> Keys.None Then
                    MoveStationUp()
                    ' Marking the key handled keeps the ListView from also moving the selection
                    ' after the swap.
                    e.Handled = True
                End If

            Case Keys.Down
                If (e.Modifiers And Keys.Control) <> Keys.None Then
                    MoveStationDown()
                    e.Handled = True
                End If

        End Select

    End Sub

    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        EditStation()
    End Sub

    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        AddStation()
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        DeleteStation()
    End Sub

    Private Sub btnMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveUp.Click
        MoveStationUp()
    End Sub

    Private Sub btnMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveDown.Click
        MoveStationDown()
    End Sub

    Private Sub mnuStationGrid_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles mnuStationGrid.Opening

        Dim blnItemsSelected As Boolean = lvwStations.SelectedItems.Count > 0

        ' btnEdit is kept in step with the selection by DisplayControls, so mirroring it gives the
        ' menu the same rule.
        cmiEdit.Enabled = btnEdit.Enabled
        cmiNew.Enabled = True
        cmiDelete.Enabled = blnItemsSelected
        cmiEnabled.Enabled = blnItemsSelected
        ' This item is hidden in every case, even though its enabled state still tracks the
        ' selection.
        cmiEnabled.Visible = False

        'Depending on the selected index in the listview, the move up / move down items are enabled.
        If blnItemsSelected Then
            ' Only the first selected row is considered, matching the Move routines, which also
            ' act on SelectedItems(0).
            Dim intIndex As Integer = lvwStations.SelectedItems(0).Index
            cmiMoveUp.Enabled = (intIndex > 0)
            cmiMoveDown.Enabled = (intIndex < lvwStations.Items.Count - 1)
        Else
            cmiMoveUp.Enabled = False
            cmiMoveDown.Enabled = False
        End If
    End Sub

    Private Sub cmiEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmiEdit.Click
        EditStation()
    End Sub

    Private Sub cmiNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmiNew.Click
        AddStation()
    End Sub

    Private Sub cmiDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmiDelete.Click
        DeleteStation()
    End Sub

    Private Sub cmiMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmiMoveUp.Click
        MoveStationUp()
    End Sub

    Private Sub cmiMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmiMoveDown.Click
        MoveStationDown()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    '*************************** Private Functions / Procedures follow *******************************
    Private Sub PopulateForm()
        'CTDB-88.
        'Display all configured stations in the form
        Dim colStationConfig As List(Of StationConfig) = mridDB.GetAllStationConfigs
        'Get the saved view order of the stations
        Dim strStationList As String = App.Configuration.StationViewOrder

        ' Empty entries are dropped, so an empty setting yields an empty list and every station
        ' falls through to the append loop below in database order. For example, "A" & vbLf & "B"
        ' gives {"A", "B"}.
        Dim lstStationOrder As List(Of String) = strStationList.Split(New Char() {vbLf}, StringSplitOptions.RemoveEmptyEntries).ToList    'CTDB-88

        'Populate the ListView using view order
        For Each str As String In lstStationOrder
            For Each objStation As StationConfig In colStationConfig
                If objStation.Name <> str Then Continue For
                ' The list is changed while it is being enumerated, but Exit For follows at once,
                ' so the enumerator is never advanced afterwards. Removing the station means a
                ' name repeated in the saved order matches only once and is not appended again
                ' below.
                Call colStationConfig.Remove(objStation)
                lvwStations.Items.Add(CreateListItemFromStationConfig(objStation))
                Exit For
            Next
        Next

        'Add any remaining stations to the bottom of the list
        For Each objStation As StationConfig In colStationConfig
            lvwStations.Items.Add(CreateListItemFromStationConfig(objStation))
        Next

        DisplayControls()

    End Sub


    Private Function CreateListItemFromStationConfig(ByVal objStation As StationConfig) As ListViewItem

        Dim lviStation As ListViewItem
        ' The upper bound of 2 gives three subitems: name, description and IP address. EditStation
        ' rewrites them through colName, colDescription and colIPAddress, so the order here must
        ' match those columns.
        Dim lstrValues(2) As String

        lstrValues(0) = objStation.Name
        lstrValues(1) = objStation.Description
        lstrValues(2) = objStation.IPAddress

        lviStation = New ListViewItem(lstrValues)
        'CTDB-83
        If Not String.IsNullOrEmpty(objStation.StationAlias) Then
            lviStation.BackColor = Color.Black
            lviStation.ForeColor = Color.White
            lviStation.ToolTipText = String.Format(DisplayProperties.StationAliasFormat, objStation.StationAlias)
        End If

        ' DeleteStation and SaveStationViewOrder read the station back from Tag rather than from
        ' the row text.
        lviStation.Tag = objStation

        Return lviStation

    End Function


    Private Sub DisplayControls()

        'The New button is always enabled.
        Dim blnItemsSelected As Boolean = lvwStations.SelectedItems.Count > 0
        btnEdit.Enabled = blnItemsSelected
        btnNew.Enabled = True
        btnDelete.Enabled = blnItemsSelected

        If blnItemsSelected Then
            btnMoveUp.Enabled = (lvwStations.SelectedItems(0).Index > 0)
            btnMoveDown.Enabled = (lvwStations.SelectedItems(0).Index < lvwStations.Items.Count - 1)
        Else
            btnMoveUp.Enabled = False
            btnMoveDown.Enabled = False
        End If

    End Sub


    Private Function EditStation() As Boolean
        'Gets the selected item from the listview.

        If lvwStations.SelectedItems.Count <= 0 Then Return False

        Dim lviSelected As ListViewItem
        Dim strStationName As String
        Dim objStation As StationConfig

        'Gets the selected item and retrieves the selected item
        lviSelected = lvwStations.SelectedItems(0)
        strStationName = lviSelected.SubItems(colName.Index).Text
        ' The station is fetched again from the database by the name shown in the row, not taken
        ' from Tag.
        objStation = GetStationByName(strStationName)

        If objStation Is Nothing Then Return False

        Dim blnSuccess As Boolean = False

        Using objEditStation As frmEditStation = New frmEditStation(objStation, mridDB.GetAllStationConfigs)
            If objEditStation.ShowDialog() = Windows.Forms.DialogResult.OK Then
                objStation = objEditStation.StnConfig

                ' The row is only updated when the database update succeeds. On Cancel or on
                ' failure the method returns False and nothing changes.
                If mridDB.UpdateStationConfig(objStation) Then

                    'Edits on the listview.
                    lviSelected.SubItems.Item(colName.Index).Text = objStation.Name

                    'CTDB-83
                    If Not String.IsNullOrEmpty(objStation.StationAlias) Then
                        lviSelected.BackColor = Color.Black
                        lviSelected.ForeColor = Color.White
                        lviSelected.ToolTipText = String.Format(DisplayProperties.StationAliasFormat, objStation.StationAlias)
                    Else
                        ' Clearing an alias must undo the highlight from
                        ' CreateListItemFromStationConfig, so the colours and tooltip are reset
                        ' explicitly.
                        lviSelected.BackColor = Color.White
                        lviSelected.ForeColor = Color.Black
                        lviSelected.ToolTipText = Nothing
                    End If

                    lviSelected.SubItems.Item(colDescription.Index).Text = objStation.Description
                    lviSelected.SubItems.Item(colIPAddress.Index).Text = objStation.IPAddress

                    mblnConfigChanged = True                                                  'CTDB-88
                    DisplayControls()

                    blnSuccess = True

                End If

            End If

        End Using

        Return blnSuccess

    End Function

    Private Function AddStation() As Boolean

        Dim blnSuccess As Boolean = False
        Dim lviNewStation As ListViewItem

        Using objFrmEditStation As frmEditStation = New frmEditStation(Nothing, mridDB.GetAllStationConfigs)

            objFrmEditStation.ShowDialog()

            If objFrmEditStation.DialogResult = Windows.Forms.DialogResult.OK Then

                Dim objStation As StationConfig = objFrmEditStation.StnConfig
                ' The view order handed to the database is the new station's position at the end
                ' of the list. For example, with 4 rows it is 4, which is the index the row is
                ' inserted at below.
                Dim intViewOrder As Integer = lvwStations.Items.Count

                If mridDB.AddStationConfig(objStation, intViewOrder) Then
                    lviNewStation = CreateListItemFromStationConfig(objStation)
                    Dim intIndex As Integer = lvwStations.Items.Count
                    lvwStations.Items.Insert(intIndex, lviNewStation)

                    ' The new row is scrolled into view, selected and focused, so the button
                    ' states computed next reflect it.
                    OrderViews(intIndex)

                    mblnConfigChanged = True                                         'CTDB-88
                    DisplayControls()

                    blnSuccess = True
                End If
            End If
            ' Returning inside Using still disposes the dialog.
            Return blnSuccess    'CTDB-91.
        End Using
    End Function

    Private Sub OrderViews(ByVal cintItemIndex As Integer)

        ' The index is clamped to the last row. For example, deleting index 4 of 5 rows leaves 4
        ' rows, and the index becomes 3.
        If cintItemIndex >= lvwStations.Items.Count - 1 Then cintItemIndex = lvwStations.Items.Count - 1

        ' When the list is empty, Count - 1 is -1, so nothing is selected.
        If cintItemIndex >= 0 Then
            lvwStations.Items(cintItemIndex).EnsureVisible()
            lvwStations.Items(cintItemIndex).Selected = True
            lvwStations.Items(cintItemIndex).Focused = True
        End If

    End Sub


    Private Function DeleteStation() As Boolean

        If lvwStations.SelectedItems.Count <= 0 Then Return False

        'Gets the selected item and retrieves its station
        Dim intIndex As Integer = lvwStations.SelectedItems(0).Index
        ' The index is kept so that OrderViews can select the row that moves up into the freed
        ' slot.
        Dim objStation As StationConfig = TryCast(lvwStations.Items(intIndex).Tag, StationConfig)

        If objStation Is Nothing Then Return False

        Dim blnSuccess As Boolean = False

        If MessageBox.Show(String.Format("Are you sure you want to delete the station '{0}'?", objStation.Name), "Delete Station", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

            ' The row is removed only after the database delete succeeds; if the user answers No,
            ' the method returns False.
            If mridDB.DeleteStationConfig(objStation.Name) Then
                lvwStations.Items(intIndex).Remove()
                OrderViews(intIndex)

                mblnConfigChanged = True                                    'CTDB-88
                DisplayControls()
                blnSuccess = True
            End If

        End If

        Return blnSuccess

    End Function

    Private Function GetStationByName(ByVal strStationName As String) As StationConfig

        ' Every lookup queries the database again. The first station whose name matches exactly is
        ' returned, or Nothing when none matches.
        For Each objStation As StationConfig In mridDB.GetAllStationConfigs
            If objStation.Name <> strStationName Then Continue For
            Return objStation
        Next

        Return Nothing

    End Function


    Private Function MoveStationUp() As Boolean

        If lvwStations.SelectedItems.Count <= 0 Then Return False

        'Moving the station up the order means that the index of the station in the list view is decreased by 1 row.
        Dim intViewOrder As Integer = lvwStations.SelectedItems(0).Index

        ' The top row cannot move up; the Move Up button and menu item are disabled in that case,
        ' but the keyboard path reaches this check.
        If intViewOrder <= 0 Then Return False

        SwapListItems(intViewOrder, intViewOrder - 1)
        DisplayControls()
        Return True

    End Function

    Private Function MoveStationDown() As Boolean

        If lvwStations.SelectedItems.Count <= 0 Then Return False

        'Moving the station down the order means that the index of the station in the list view is increased by 1 row.
        Dim intViewOrder As Integer = lvwStations.SelectedItems(0).Index

        ' The bottom row cannot move down.
        If intViewOrder >= lvwStations.Items.Count - 1 Then Return False

        SwapListItems(intViewOrder, intViewOrder + 1)
        DisplayControls()
        Return True

    End Function

    Private Function SwapListItems(ByVal cintItemIndex1 As Integer, ByVal cintItemIndex2 As Integer) As Boolean

        Dim blnSuccess As Boolean

        ' Only the upper bounds are checked; both callers guarantee that the indexes are not
        ' negative.
        If cintItemIndex1 >= lvwStations.Items.Count Then
            blnSuccess = False
        ElseIf cintItemIndex2 >= lvwStations.Items.Count Then
            blnSuccess = False
        Else
            ' The original second index is the moved row's destination, captured before the swap
            ' below can reorder the two indexes, so that row is the one scrolled into view.
            Dim intNewIndex As Integer = cintItemIndex2

            If cintItemIndex2 < cintItemIndex1 Then
                'Swap the item indexes
                Dim intTemp As Integer = cintItemIndex1
                cintItemIndex1 = cintItemIndex2
                cintItemIndex2 = intTemp
            End If

            'Swap the list view items at the specified indexes
            Dim lviItem1 As ListViewItem = lvwStations.Items(cintItemIndex1)
            Dim lviItem2 As ListViewItem = lvwStations.Items(cintItemIndex2)

            Me.SuspendLayout()
            ' The higher index is removed first so the lower index still refers to the same row.
            ' The rows are then inserted back lower-first. For example, swapping rows 2 and 3
            ' removes 3, removes 2, inserts the old row 3 at 2 and the old row 2 at 3.
            lvwStations.Items.RemoveAt(cintItemIndex2)
            lvwStations.Items.RemoveAt(cintItemIndex1)
            lvwStations.Items.Insert(cintItemIndex1, lviItem2)
            lvwStations.Items.Insert(cintItemIndex2, lviItem1)

            lvwStations.Items(intNewIndex).EnsureVisible()
            Me.ResumeLayout()
        End If

        Return blnSuccess

    End Function

    Private Function SaveStationViewOrder() As Boolean     'CTDB-88

        Dim blnSuccess As Boolean = False
        Dim lstStationNames As List(Of String) = New List(Of String)
        Dim strStationOrder As String

        ' Rows without a StationConfig Tag are left out of the saved order.
        For Each lviItem As ListViewItem In lvwStations.Items
            Dim objStation As StationConfig = TryCast(lviItem.Tag, StationConfig)
            If objStation IsNot Nothing Then
                lstStationNames.Add(objStation.Name)
            End If
        Next

        ' The names are joined with the same line-feed separator that PopulateForm splits on.
        strStationOrder = String.Join(vbLf, lstStationNames.ToArray)

        ' The configuration is written only when the text differs, so an unchanged order returns
        ' False. The view-order flag is set even if Write fails.
        If strStationOrder <> App.Configuration.StationViewOrder Then
            App.Configuration.StationViewOrder = strStationOrder
            blnSuccess = App.Configuration.Write()
            mblnStnViewOrderChanged = True
        End If

        Return blnSuccess

    End Function

End Class
End Namespace
