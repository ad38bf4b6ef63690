Imports CabineTRACK_Host_App

''' <summary>
''' The Edit Stations and Edit Station dialogs on the database stand-in, and the main window after
''' them.
''' </summary>
Public Class EditStationsTests
    Implements IDisposable

    Public Sub New()
        DBManager.GetInstance().OpenDatabase(EnsureSqlServer(), 30)
        SetStations("Alpha", "10.0.0.1", "Bravo", "10.0.0.2")
        CabineTRACK_Host_App.App.Configuration.StationViewOrder = ""
    End Sub

    ''' <summary>
    ''' Closes any open windows, then empties Stations and the saved order so that no test's rows or
    ''' order reach the next test.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        CloseAll()
        ExecuteSql("DELETE FROM Stations")
        CabineTRACK_Host_App.App.Configuration.StationViewOrder = ""
    End Sub

    ''' <summary>
    ''' Show rather than ShowDialog lets the test go on and read the list while the dialog stays
    ''' open.
    ''' </summary>
    Private Shared Function OpenEditStations() As frmEditStations
        Dim dlg As New frmEditStations()
        dlg.Show()
        Return dlg
    End Function

    ''' <summary>
    ''' The first sub-item is the item's own text, so a row reads as {Name, Description, Location}.
    ''' </summary>
    Private Shared Function Cells(row As ListViewItem) As String()
        Return row.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(c) c.Text).ToArray()
    End Function

    <Fact>
    Public Sub ListShowsTheStationsRowsInTheSavedOrder()
        ExecuteSql("INSERT INTO Stations(Name,Description,Location,StationAlias) VALUES('Charlie','Charlie desc','10.0.0.3','Line C')")
        ' Stations named in the saved order come first, in that order, and Bravo, which is not
        ' named, follows: Charlie, Alpha, Bravo.
        CabineTRACK_Host_App.App.Configuration.StationViewOrder = "Charlie" & vbLf & "Alpha"
        Dim dlg As frmEditStations = OpenEditStations()
        Assert.Equal({"Charlie", "Alpha", "Bravo"}, Names(dlg.lvwStations))
        Assert.Equal({"Charlie", "Charlie desc", "10.0.0.3"}, Cells(dlg.lvwStations.Items(0)))
        Assert.Equal("Alias: Line C", dlg.lvwStations.Items(0).ToolTipText)
    End Sub

    <Fact>
    Public Sub NewAddsAStationWithItsAlias()
        Dim dlg As frmEditStations = OpenEditStations()
        ' The handler is set up before the click that opens the Edit Station window, so it fills
        ' in and confirms that window as soon as it appears.
        OnNextWindow(Sub(f)
                         Dim edit As frmEditStation = DirectCast(f, frmEditStation)
                         edit.txtName.Text = "Charlie"
                         edit.txtDescription.Text = "Third line"
                         edit.txtIPAddress.Text = "10.0.0.3"
                         edit.cbEnableStationAlias.Checked = True
                         edit.txtStationAliasName.Text = "Line C"
                         edit.btnOK.PerformClick()
                     End Sub)
        dlg.btnNew.PerformClick()
        ' With Alpha and Bravo already listed, the new station goes to index 2.
        Assert.Equal({"Charlie", "Third line", "10.0.0.3"}, Cells(dlg.lvwStations.Items(2)))
        Assert.Equal("Alias: Line C", dlg.lvwStations.Items(2).ToolTipText)
        Assert.True(dlg.StnConfigChanged)
        Assert.Equal({"Third line|10.0.0.3|Line C"}, QueryColumn("SELECT Description || '|' || Location || '|' || StationAlias FROM Stations WHERE Name = 'Charlie'"))
    End Sub

    <Fact>
    Public Sub EditStationRefusesAnEmptyNameADuplicateAndABadAddress()
        ' Nothing opens the dialog for a new station; the stored configs are what the duplicate
        ' checks compare against.
        Dim dlg As New frmEditStation(Nothing, DBManager.GetInstance().GetAllStationConfigs())
        dlg.Show()
        ' Setting "x" and then "" makes sure the text really changes, so the empty name is what
        ' disables OK.
        dlg.txtName.Text = "x"
        dlg.txtName.Text = ""
        Assert.False(dlg.btnOK.Enabled)
        ' PerformClick on a disabled button raises no Click, so the dialog stays open with no
        ' result.
        dlg.btnOK.PerformClick()
        Assert.True(dlg.Visible)
        Assert.Equal(DialogResult.None, dlg.DialogResult)

        Dim boxes As New List(Of String)
        ' Each call sets up one handler for the next window, which records the message box text
        ' and closes the box with OK; the helper is called again before each click that should
        ' show a box.
        Dim answer As Action = Sub() OnNextWindow(Sub(b)
                                                      boxes.Add(MessageText(b))
                                                      b.DialogResult = DialogResult.OK
                                                  End Sub)
        dlg.txtName.Text = "Alpha"
        dlg.txtIPAddress.Text = "10.0.0.9"
        answer()
        dlg.btnOK.PerformClick()
        Assert.StartsWith("A station named 'Alpha' already exists.", boxes.Last())

        dlg.txtName.Text = "Charlie"
        ' An address with only three parts disables OK before any check runs.
        dlg.txtIPAddress.Text = "10.0.0"
        Assert.False(dlg.btnOK.Enabled)
        dlg.txtIPAddress.Text = "10.0.0.2"
        answer()
        dlg.btnOK.PerformClick()
        Assert.StartsWith("IP Address '10.0.0.2' already exists in Station 'Bravo'", boxes.Last())
        ' After a refused OK the dialog is still open and has no result, so the user can correct
        ' the entry.
        Assert.False(dlg.IsDisposed)
        Assert.Equal(DialogResult.None, dlg.DialogResult)

        ' No handler is set up here; the count staying at 2 shows that a unique name and address
        ' bring up no box.
        dlg.txtIPAddress.Text = "10.0.0.3"
        dlg.btnOK.PerformClick()
        Assert.Equal(2, boxes.Count)
        Assert.Equal(DialogResult.OK, dlg.DialogResult)
        Assert.Equal("Charlie", dlg.StnConfig.Name)
    End Sub

    <Fact>
    Public Sub EditChangesTheSelectedStation()
        Dim dlg As frmEditStations = OpenEditStations()
        ' Index 1 is Bravo in the default order.
        dlg.lvwStations.Items(1).Selected = True
        ' Starts as True, so the assertion below passes only if the handler ran and found the name
        ' box disabled.
        Dim nameEditable As Boolean = True
        OnNextWindow(Sub(f)
                         Dim edit As frmEditStation = DirectCast(f, frmEditStation)
                         nameEditable = edit.txtName.Enabled
                         edit.txtDescription.Text = "Bravo line"
                         edit.txtIPAddress.Text = "10.0.0.22"
                         edit.cbEnableStationAlias.Checked = True
                         edit.txtStationAliasName.Text = "Line B"
                         edit.btnOK.PerformClick()
                     End Sub)
        dlg.btnEdit.PerformClick()
        Assert.False(nameEditable)
        Assert.Equal({"Bravo", "Bravo line", "10.0.0.22"}, Cells(dlg.lvwStations.Items(1)))
        Assert.Equal("Alias: Line B", dlg.lvwStations.Items(1).ToolTipText)
        Assert.Equal({"Bravo line|10.0.0.22|Line B"}, QueryColumn("SELECT Description || '|' || Location || '|' || StationAlias FROM Stations WHERE Name = 'Bravo'"))
    End Sub

    <Fact>
    Public Sub DeleteAsksAndRemovesTheStation()
        Dim dlg As frmEditStations = OpenEditStations()
        dlg.lvwStations.Items(0).Selected = True
        Dim question As String = Nothing
        ' Answering No must leave both rows; the second click answers Yes and the row goes from
        ' both the list and the table.
        OnNextWindow(Sub(b)
                         question = MessageText(b)
                         b.DialogResult = DialogResult.No
                     End Sub)
        dlg.btnDelete.PerformClick()
        Assert.Equal("Are you sure you want to delete the station 'Alpha'?", question)
        Assert.Equal(2, dlg.lvwStations.Items.Count)

        OnNextWindow(Sub(b) b.DialogResult = DialogResult.Yes)
        dlg.btnDelete.PerformClick()
        Assert.Equal({"Bravo"}, Names(dlg.lvwStations))
        Assert.Equal({"Bravo"}, QueryColumn("SELECT Name FROM Stations"))
    End Sub

    <Fact>
    Public Sub MoveUpAndDownReorderAndCloseSavesTheOrder()
        ExecuteSql("INSERT INTO Stations(Name,Description,Location) VALUES('Charlie','Charlie desc','10.0.0.3')")
        Dim dlg As frmEditStations = OpenEditStations()
        ' Charlie, added last, is at index 2, so two moves up bring it to the top, where Move Up
        ' is disabled.
        dlg.lvwStations.Items(2).Selected = True
        dlg.btnMoveUp.PerformClick()
        dlg.btnMoveUp.PerformClick()
        Assert.Equal({"Charlie", "Alpha", "Bravo"}, Names(dlg.lvwStations))
        Assert.False(dlg.btnMoveUp.Enabled)
        dlg.btnMoveDown.PerformClick()
        Assert.Equal({"Alpha", "Charlie", "Bravo"}, Names(dlg.lvwStations))

        dlg.btnClose.PerformClick()
        Assert.True(dlg.StnViewOrderChanged)
        ' A fresh AppConfig reads the settings file, which shows that Close wrote the order there,
        ' joined by line feeds, and did not only change it in memory.
        Dim saved As New AppConfig()
        saved.Initialize()
        Assert.Equal("Alpha" & vbLf & "Charlie" & vbLf & "Bravo", saved.StationViewOrder)
    End Sub

    <Fact>
    Public Sub AfterCloseTheMainWindowShowsTheChangedStationsInTheNewOrder()
        Dim main As frmMain = OpenMain()
        ' Pump waits until the main window has loaded the two seeded stations.
        Assert.True(Pump(Function() main.lsvStations.Items.Count = 2))
        ' The handlers are nested: the Edit Stations handler sets up one for each Edit Station or
        ' message box that its own clicks open. New appends Charlie as [Alpha, Bravo, Charlie];
        ' Move Up, acting on the selection after New, gives [Alpha, Charlie, Bravo]; deleting
        ' index 0 leaves [Charlie, Bravo]; index 1, Bravo, then gets alias Line B.
        OnNextWindow(Sub(f)
                         Dim dlg As frmEditStations = DirectCast(f, frmEditStations)
                         OnNextWindow(Sub(e)
                                          Dim edit As frmEditStation = DirectCast(e, frmEditStation)
                                          edit.txtName.Text = "Charlie"
                                          edit.txtIPAddress.Text = "10.0.0.3"
                                          edit.cbEnableStationAlias.Checked = True
                                          edit.txtStationAliasName.Text = "Line C"
                                          edit.btnOK.PerformClick()
                                      End Sub)
                         dlg.btnNew.PerformClick()
                         dlg.btnMoveUp.PerformClick()
                         dlg.lvwStations.Items(0).Selected = True
                         OnNextWindow(Sub(b) b.DialogResult = DialogResult.Yes)
                         dlg.btnDelete.PerformClick()
                         dlg.lvwStations.Items(1).Selected = True
                         OnNextWindow(Sub(e)
                                          Dim edit As frmEditStation = DirectCast(e, frmEditStation)
                                          edit.cbEnableStationAlias.Checked = True
                                          edit.txtStationAliasName.Text = "Line B"
                                          edit.btnOK.PerformClick()
                                      End Sub)
                         dlg.btnEdit.PerformClick()
                         dlg.btnClose.PerformClick()
                     End Sub)
        main.mnuToolsEditStations.PerformClick()
        ' The main list may update after the click returns, so the wait covers both the order and
        ' the second row's tooltip being set.
        Assert.True(Pump(Function() Names(main.lsvStations).SequenceEqual({"Charlie", "Bravo"}) AndAlso main.lsvStations.Items(1).ToolTipText IsNot Nothing))
        Assert.Equal("Alias: Line C", main.lsvStations.Items(0).ToolTipText)
        Assert.Equal("Alias: Line B", main.lsvStations.Items(1).ToolTipText)
    End Sub

End Class
