Imports Infragistics.Win.UltraWinGrid
Imports WelvoVia.Designer

''' <summary>
''' The record grid's (CSEDataGrid's) jobs on the "Projects" table (RecordProjects): group-by box and
''' column order kept across a new logon, Select Columns, print and preview, add and refresh, link
''' cells and type-ahead search.
''' </summary>
Public Class GridTests

    ''' <summary>Raises the grid's LostFocus, as leaving the grid does.</summary>
    Private Shared Sub Leave(ByVal Grid As CSEDataGrid)
        ' Raise calls the inner grid's protected OnLostFocus by its name, because a protected
        ' method can't be called from here.
        DesignerDialogs.Raise(Grid.Grid, "OnLostFocus", EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Three projects for one contact, two with a budget of 100 and one of 50, so grouping by
    ''' Budget gives a group of 2 rows and a group of 1; the same grouping is checked again on the
    ''' grid shown after a new logon.
    ''' </summary>
    <Fact>
    Public Sub TheGroupButtonGroupsTheRowsAndTheGroupingSurvivesANewLogon()
        Using p As New RecordProjects
            Dim brown = p.Contact("Brown")
            p.AddProject("Roof", 100, brown)
            p.AddProject("Garden", 100, brown)
            p.AddProject("Shed", 50, brown)
            Dim grid As CSEDataGrid = RecordTests.ShowContact(p, brown)
            RecordTests.Click(grid, "btnGroup")
            ' The group button's visible effect is the OutlookGroupBy view style, which is what
            ' shows the group-by box.
            Assert.Equal(ViewStyleBand.OutlookGroupBy, grid.Grid.DisplayLayout.ViewStyleBand)
            ' The Budget column set in the group-by box, as its header's "Group By This Column" does.
            grid.Grid.DisplayLayout.Bands(0).SortedColumns.Add(RecordTests.Column(grid, "Budget"), False, True)
            Leave(grid)
            ' Each group row's child count, sorted largest first: the 100 group holds two projects
            ' and the 50 group one, so the order the groups come in doesn't matter.
            Assert.Equal({2, 1}, grid.Grid.Rows.Cast(Of UltraGridGroupByRow).Select(Function(g) g.Rows.Count).OrderByDescending(Function(n) n))

            ' After the new logon the grid is looked up again from a freshly shown contact, so the
            ' view style and the Budget grouping checked below must come back with it.
            p.LogOnAgain()
            grid = RecordTests.ShowContact(p, p.Contact("Brown"))
            Assert.Equal(ViewStyleBand.OutlookGroupBy, grid.Grid.DisplayLayout.ViewStyleBand)
            Assert.True(RecordTests.Column(grid, "Budget").IsGroupByColumn)
            ' Two group-by rows again, one for each distinct budget.
            Assert.Equal(2, grid.Grid.Rows.Cast(Of UltraGridRow).Count(Function(r) r.IsGroupByRow))
        End Using
    End Sub

    ''' <summary>
    ''' A column move is made through the grid's own display-index handler, then checked on the grid
    ''' shown after a new logon.
    ''' </summary>
    <Fact>
    Public Sub AMovedColumnKeepsItsPlaceAfterANewLogon()
        Using p As New RecordProjects
            Dim brown = p.Contact("Brown")
            p.AddProject("Roof", 100, brown)
            Dim grid As CSEDataGrid = RecordTests.ShowContact(p, brown)
            ' The Budget header dragged to the first place.
            Dim dragged As New DataGridViewTextBoxColumn With {.Tag = RecordTests.Column(grid, "Budget"), .DisplayIndex = 0}
            ' The private handler is reached by reflection and given a DataGridView column whose
            ' Tag carries the Budget grid column and whose DisplayIndex is 0, the event a header
            ' dropped into first place raises.
            GetType(UltraGrid).GetMethod("View_ColumnDisplayIndexChanged", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(grid.Grid, New Object() {grid.Grid, New DataGridViewColumnEventArgs(dragged)})

            p.LogOnAgain()
            grid = RecordTests.ShowContact(p, p.Contact("Brown"))
            ' Captions of the visible columns in header order, so shown(0) is the leftmost one.
            Dim shown = grid.Grid.DisplayLayout.Bands(0).Columns.Cast(Of UltraGridColumn).Where(Function(c) Not c.Hidden).OrderBy(Function(c) c.Header.VisiblePosition).Select(Function(c) c.Header.Caption).ToList
            Assert.Equal("Budget", shown(0))
            ' Project Name must still be among them: the move reorders columns and hides none.
            Assert.Contains("Project Name", shown)
        End Using
    End Sub

    ''' <summary>
    ''' A related contact field picked in Select Columns must show in the grid at once, and after a
    ''' new logon it must carry the linked contact's value.
    ''' </summary>
    <Fact>
    Public Sub AContactColumnChosenInSelectColumnsShowsInTheGridAndAfterANewLogon()
        Using p As New RecordProjects
            p.AddProject("Roof", 100, p.Contact("Brown"))
            p.Projects.RefreshRelatedFields()
            Dim grid As CSEDataGrid = RecordTests.ShowContact(p, p.Contact("Brown"))
            ' The handler is given the forms that open and returns early for any that is not the
            ' Select Columns dialog.
            p.Session.Run(Sub() RecordTests.Click(grid, "btnSelectColumns"),
                          Sub(f)
                              If TypeOf f IsNot WelvoVia.Designer.SelectColumns Then Return
                              Dim bar = CType(f.Controls.Find("lstColumns", True)(0), Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar)
                              ' Single runs over every group's items, so the test fails if no
                              ' item, or more than one, is captioned Phone.
                              Dim item = bar.Groups.SelectMany(Function(g) g.Items).Single(Function(i) i.Text = "Phone")
                              item.Checked = True
                              ' The checked item is moved right, then the dialog's accept button
                              ' confirms the choice.
                              CType(f.Controls.Find("btnMoveRight", True)(0), Button).PerformClick()
                              CType(f.AcceptButton, Button).PerformClick()
                          End Sub)
            Assert.Empty(p.Session.Errors)
            ' The column chosen is added to those shown before.
            Assert.False(RecordTests.Column(grid, "Phone").Hidden)
            Assert.False(RecordTests.Column(grid, "Project Name").Hidden)
            ' The related contact's column is read back from the personal settings.
            p.LogOnAgain()
            grid = RecordTests.ShowContact(p, p.Contact("Brown"))
            ' The first row's Phone cell holds the linked contact's number, so the column is
            ' filled from the related record and not just listed.
            Assert.Equal("206-555-0172", CStr(grid.Grid.Rows(0).Cells(RecordTests.Column(grid, "Phone")).Value))
        End Using
    End Sub

    ''' <summary>
    ''' The print button opens a print preview; the preview's own Print button must send the grid's
    ''' document to the default printer rather than to the preview.
    ''' </summary>
    <Fact>
    Public Sub PrintPreviewShowsTheGridAndItsPrintGoesToTheDefaultPrinter()
        Using p As New RecordProjects
            p.AddProject("Roof", 100, p.Contact("Brown"))
            Dim grid As CSEDataGrid = RecordTests.ShowContact(p, p.Contact("Brown"))
            Dim printed As New List(Of String)
            Dim doc As UltraGridPrintDocument = Nothing
            p.Session.Run(Sub() RecordTests.Click(grid, "btnPrint"),
                          Sub(f)
                              Dim preview = TryCast(f, Infragistics.Win.Printing.UltraPrintPreviewDialog)
                              If preview Is Nothing Then Return
                              doc = CType(preview.Document, UltraGridPrintDocument)
                              ' EndPrint can fire for the preview's own rendering too, so the
                              ' recorded lines are searched with Contains for the one with preview
                              ' False instead of being compared whole.
                              AddHandler doc.EndPrint, Sub(s, e) printed.Add("default printer " & doc.PrinterSettings.IsDefaultPrinter & ", preview " & doc.PrintController.IsPreview)
                              ' The preview's Print button, then the preview closed.
                              Dim bar = preview.Controls.OfType(Of ToolBar).Single
                              ' BeginInvoke defers the click and the close until this handler has
                              ' returned and the preview's message loop picks them up.
                              preview.BeginInvoke(Sub()
                                                      ' The toolbar's first button is taken as Print;
                                                      ' raising OnButtonClick sends the click as the
                                                      ' toolbar itself would.
                                                      DesignerDialogs.Raise(bar, "OnButtonClick", New ToolBarButtonClickEventArgs(bar.Buttons(0)))
                                                      preview.Close()
                                                  End Sub)
                          End Sub)
            Assert.Empty(p.Session.Errors)
            ' The same instance: the document prints the grid on screen.
            Assert.Same(grid.Grid, doc.Grid)
            Assert.Contains("default printer True, preview False", printed)
        End Using
    End Sub

    ''' <summary>
    ''' Add opens the record form for a new project of the shown contact; Refresh then picks up a
    ''' project added outside the grid.
    ''' </summary>
    <Fact>
    Public Sub AddOpensTheRecordFormOfANewRecordOfTheContactAndRefreshShowsNewRecords()
        Using p As New RecordProjects
            Dim brown = p.Contact("Brown")
            Dim grid As CSEDataGrid = RecordTests.ShowContact(p, brown)
            p.Session.Run(Sub() RecordTests.Click(grid, "btnAdd"),
                          Sub(f)
                              ' Only the record form is filled in; other forms pass through
                              ' untouched.
                              If TypeOf f IsNot SubEntityForm Then Return
                              RecordTests.Type(f, "Project Name", "Bridge")
                              CType(f.AcceptButton, Button).PerformClick()
                          End Sub)
            ' Messages and errors are joined into one string so a failure shows their text;
            ' equality with the empty string means neither arose.
            Assert.Equal("", String.Join(vbLf, p.Session.Messages.Concat(p.Session.Errors)))
            Assert.Equal({"Bridge"}, RecordTests.Rows(grid))

            ' Added directly to the data, so the grid can show it only after Refresh.
            p.AddProject("Roof", 100, brown)
            RecordTests.Click(grid, "btnRefresh")
            Assert.Equal({"Bridge", "Roof"}, RecordTests.Rows(grid))
        End Using
    End Sub

    ''' <summary>
    ''' Clicking the Contact link cell of a project row opens the contact it links to.
    ''' </summary>
    <Fact>
    Public Sub AContactLinkCellOpensItsContact()
        Using p As New RecordProjects
            Dim brown = p.Contact("Brown")
            Dim grid As CSEDataGrid = RecordTests.ListViewRow(p, p.AddProject("Roof", 100, brown))
            ' The grid control holds a single DataGridView, and the cell click is raised on that
            ' inner view.
            Dim view As DataGridView = grid.Grid.Controls.OfType(Of DataGridView).Single
            Dim link As DataGridViewColumn = view.Columns.Cast(Of DataGridViewColumn).Single(Function(c) c.Tag Is RecordTests.Column(grid, "Contact"))
            ' The event names the link column by its index and the row by the first selected row,
            ' which is the project's row that ListViewRow shows.
            p.Session.Run(Sub() DesignerDialogs.Raise(view, "OnCellContentClick", New DataGridViewCellEventArgs(link.Index, view.SelectedRows(0).Index)))
            RecordTests.AssertShows(p, brown)
        End Using
    End Sub

    ''' <summary>
    ''' Selected rows must cause no error while the session logs off and the main window closes, and
    ''' the grid must end up disposed.
    ''' </summary>
    <Fact>
    Public Sub AGridWithSelectedRowsClosesWithACTWithoutAnError()
        Using p As New RecordProjects
            p.AddProject("Roof", 100, p.Contact("Brown"))
            p.AddProject("Shed", 100, p.Contact("Brown"))
            Dim grid As CSEDataGrid = RecordTests.ShowContact(p, p.Contact("Brown"))
            ' The main window is shown and its messages pumped, so the grid has live windows
            ' before the closing starts.
            p.Session.App.Show()
            Application.DoEvents()
            For Each r As UltraGridRow In grid.Grid.Rows
                r.Selected = True
            Next
            ' ACT! closing: the log-off, then its window goes.
            p.Session.Run(Sub()
                              ' Log-off runs before the window closes, the same order as when the
                              ' program itself closes.
                              p.Session.LogOff()
                              p.Session.App.Close()
                          End Sub)
            Assert.Empty(p.Session.Errors)
            Assert.True(grid.IsDisposed)
        End Using
    End Sub

    ''' <summary>
    ''' Type-ahead search: a key typed in the grid adds to a search string, selects the first row
    ''' whose sorted column starts with that string, and the string is cleared later.
    ''' </summary>
    <Fact>
    Public Sub TypingSelectsTheFirstRowWhoseSortedColumnStartsWithTheKeys()
        Using p As New RecordProjects
            Dim brown = p.Contact("Brown")
            p.AddProject("Roof", 100, brown)
            Dim garden = p.AddProject("Garden", 50, brown)
            Dim grid As CSEDataGrid = RecordTests.ShowContact(p, brown)
            ' Project Name is set as the ascending sorted column, the one the search matches
            ' against.
            grid.Grid.DisplayLayout.Bands(0).SortedColumns.Add(RecordTests.Column(grid, "Project Name"), False)
            Dim view As DataGridView = grid.Grid.Controls.OfType(Of DataGridView).Single
            Dim search = GetType(CSEDataGrid).GetField("_SearchString", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            ' The grid's window, as on the shown detail view: the search string goes through its thread.
            Assert.NotEqual(IntPtr.Zero, grid.Handle)
            p.Session.Run(Sub() DesignerDialogs.Raise(view, "OnKeyPress", New KeyPressEventArgs("g"c)))
            Assert.Empty(p.Session.Errors)
            ' The typed lowercase g is kept in the search string as G.
            Assert.Equal("G", search.GetValue(grid))
            ' Of Roof and Garden only Garden starts with G, so it is the single selected row.
            Assert.Equal(garden.ID, CType(grid.GetSelectedRowValues.Single, Act.Framework.CustomEntities.CustomSubEntity).ID)
            ' The search string clears about three seconds after the last key, from the grid's reset thread.
            Assert.True(DialogDriver.WaitFor(Function() CStr(search.GetValue(grid)) = "", 10))
        End Using
    End Sub

End Class
