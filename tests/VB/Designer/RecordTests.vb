Imports Infragistics.Win.UltraWinGrid
Imports WelvoVia.Designer

''' <summary>
''' Records on the "Projects" table (RecordProjects) behind the licence check: the tab of a
''' contact's projects, the list view and lookup, the record grid's jobs, the record form with its
''' field controls, and the count calculation into the contact's field.
''' </summary>
Public Class RecordTests

    ''' <summary>The grid's column of this caption.</summary>
    Friend Shared Function Column(ByVal Grid As CSEDataGrid, ByVal Caption As String) As UltraGridColumn
        ' Only band 0, the top-level rows, is searched. Single throws when no column or more than
        ' one column carries the caption, so a renamed header fails the test here instead of
        ' handing back the wrong column.
        Return Grid.Grid.DisplayLayout.Bands(0).Columns.Cast(Of UltraGridColumn).Single(Function(c) c.Header.Caption = Caption)
    End Function

    ''' <summary>
    ''' Each row's "Project Name" cell is read and the names are sorted, so tests can compare
    ''' against a fixed array such as {"Garden", "Roof"} whatever order the grid shows. Hidden is
    ''' not looked at, which is why the filter test counts visible rows itself.
    ''' </summary>
    Friend Shared Function Rows(ByVal Grid As CSEDataGrid) As List(Of String)
        ' The column is looked up once, outside the query, instead of once for each row inside the
        ' lambda.
        Dim column As UltraGridColumn = RecordTests.Column(Grid, "Project Name")
        Return Grid.Grid.Rows.Cast(Of UltraGridRow).Select(Function(r) CStr(r.Cells(column).Value)).OrderBy(Function(n) n).ToList
    End Function

    ''' <summary>
    ''' Single requires exactly one ACTTabPage among the detail view's tabs. The caption check makes
    ''' sure that this page is the Projects tab before its one CSEDataGrid among the direct child
    ''' controls is returned.
    ''' </summary>
    Friend Shared Function TabGrid(ByVal p As RecordProjects) As CSEDataGrid
        Dim tab As ACTTabPage = ViewTabs(p).OfType(Of ACTTabPage).Single
        Assert.Equal("Projects", tab.Text)
        Return tab.Controls.OfType(Of CSEDataGrid).Single
    End Function

    ''' <summary>The tabs of the detail view shown.</summary>
    Friend Shared Function ViewTabs(ByVal p As RecordProjects) As TabControl.TabPageCollection
        ' The current view must be a Control with a direct child named "Tabs"; searchAllChildren
        ' is False. Single throws if no such child exists, for example when a different view is
        ' current.
        Return CType(CType(p.Session.App.CurrentView, Control).Controls.Find("Tabs", False).Single, TabControl).TabPages
    End Function

    ''' <summary>The grid's row of this record.</summary>
    Friend Shared Function RowOf(ByVal Grid As CSEDataGrid, ByVal Record As Act.Framework.CustomEntities.CustomSubEntity) As UltraGridRow
        ' Records are matched by ID rather than by reference, so the row is found even when the
        ' grid's bound entity is not the same object that AddProject or RecordForm returned.
        Return Grid.Grid.Rows.Cast(Of UltraGridRow).Single(Function(r) CType(r.ListObject, Act.Framework.CustomEntities.CustomSubEntity).ID = Record.ID)
    End Function

    ''' <summary>A button or menu item of the grid's tool bar or right-click menu.</summary>
    Friend Shared Function Item(ByVal Grid As CSEDataGrid, ByVal Name As String) As ToolStripItem
        ' The item is read through a non-public instance property of that name. GetProperty
        ' returns Nothing for an unknown name, so a misspelt Name fails with a
        ' NullReferenceException at GetValue.
        Return CType(Grid.GetType.GetProperty(Name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(Grid), ToolStripItem)
    End Function

    ''' <summary>Clicks a button or menu item of the grid's tool bar or right-click menu.</summary>
    Friend Shared Sub Click(ByVal Grid As CSEDataGrid, ByVal Name As String)
        Item(Grid, Name).PerformClick()
    End Sub

    ''' <summary>The record form's cells.</summary>
    Friend Shared Function Cells(ByVal Form As Form) As IEnumerable(Of ACTFieldControl)
        ' The search covers all descendants and takes the first control named "Table". Only that
        ' control's direct ACTFieldControl children count, and indexing (0) throws if the form has
        ' no such control.
        Return Form.Controls.Find("Table", True)(0).Controls.OfType(Of ACTFieldControl)
    End Function

    ''' <summary>Types Text into the record form's field of this label and leaves the field.</summary>
    Friend Shared Sub Type(ByVal Form As Form, ByVal Label As String, ByVal Text As String)
        ' Cells without a Field are skipped. Single throws if no label matches or two labels
        ' match.
        Dim cell As ACTFieldControl = Cells(Form).Single(Function(c) c.Field IsNot Nothing AndAlso c.Field.DisplayName = Label)
        ' The cast requires the field's input to be a NuPicklistControl; the screen's Character
        ' and Currency fields both meet that.
        Dim box As NuPicklistControl = CType(cell.InputControl, NuPicklistControl)
        ' OnEnter is raised before the text is set and OnLostFocus after it, so the box goes
        ' through entering and leaving as if a user had typed. The value is checked and stored on
        ' that leave, as the Budget "abc" error in the store test shows, and no real focus is
        ' needed.
        DesignerDialogs.Raise(box.TextBox, "OnEnter", EventArgs.Empty)
        box.TextBox.Text = Text
        DesignerDialogs.Raise(box.TextBox, "OnLostFocus", EventArgs.Empty)
    End Sub

    <Fact>
    Public Sub TheListViewListsTheRecordsAndTheRecordFormRefusesAnEmptyRequiredField()
        Using p As New RecordProjects
            Dim brown = p.Contact("Brown")
            Dim s As DesignerSession = p.Session
            ' The record is added before the list view opens so the grid loads it. It is linked to
            ' Brown, who is made current just below.
            p.AddProject("Roof", 100, brown)
            p.Projects.ShowListView = True
            s.App.ApplicationState.CurrentContact = brown
            ' The command runs through the session so that message boxes and errors are collected
            ' in Messages and Errors instead of blocking the test.
            s.Run(Sub() s.App.ExecuteCommand("act-ui://com.act/application/menu/View/Projects"))
            Dim list As TableList = Assert.IsType(Of TableList)(s.App.CurrentView)
            Dim grid As CSEDataGrid = list.Controls.OfType(Of CSEDataGrid).Single
            Assert.Equal({"Roof"}, Rows(grid))

            ' Nothing is passed for the ByRef record because this test never reads it back.
            ' RecordForm still saves a new, empty record linked to Brown.
            Dim form As SubEntityForm = RecordForm(p, brown, Nothing)
            Try
                ' OK with the required name left empty: the form stays with the code's message.
                Type(form, "Budget", "250")
                ' The click runs inside Run so the validation message box is captured instead of
                ' waiting for a user.
                s.Run(Sub() CType(form.AcceptButton, Button).PerformClick())
                Assert.Equal("You cannot save this record until you fix all errors.  Look for the red circle next to fields.", s.Messages.First)
                ' Skip(1) joined into one string makes any further message show in the failure
                ' text.
                Assert.Equal("", String.Join(vbLf, s.Messages.Skip(1)))
                Assert.True(form.Visible)
                ' Each cell takes its field's size: an input of its own height, and room for the marker beside the bad field.
                Dim name As ACTFieldControl = Cells(form).Single(Function(c) c.Field IsNot Nothing AndAlso c.Field.DisplayName = "Project Name")
                Assert.True(name.HasError)
                Assert.Equal(name.InputControl.Height, name.Height)
                ' The cell must keep at least 16 pixels to the right of its input for the error
                ' marker.
                Assert.InRange(name.InputControl.Right + 16, 0, name.Width)
            Finally
                ' The form is closed only while it is still showing, so a failed assertion does
                ' not leave it open for later tests.
                If form.Visible Then form.Close()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub TheTablesNavBarGroupOpensItsListAndTheViewMenuSelectsIt()
        Using p As New RecordProjects
            p.AddProject("Roof", 100, p.Contact("Brown"))
            p.Projects.ShowListView = True
            ' ShowListView only reaches the nav bar after a new logon, because LogOnAgain saves
            ' the metadata and logs on again before the bar is checked.
            p.LogOnAgain()
            Dim s As DesignerSession = p.Session, bar As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar = s.App.NavBar
            ' The Designer adds the table's group to ACT!'s nav bar once the bar is up.
            Assert.True(DialogDriver.WaitFor(Function() bar.Groups.Any(Function(g) g.Key = "Projects"), 10))
            ' A click on the group: the bar's click, then the group selected, as the tree does.
            s.Run(Sub()
                      DesignerDialogs.Raise(bar, "OnClick", EventArgs.Empty)
                      bar.Groups("Projects").Selected = True
                      ' WaitFor polls for up to 5 seconds. Its result is not asserted here; the
                      ' cast to TableList below fails if the view never switched.
                      DialogDriver.WaitFor(Function() TypeOf s.App.CurrentView Is TableList, 5)
                  End Sub)
            Assert.Equal({"Roof"}, Rows(CType(s.App.CurrentView, TableList).Controls.OfType(Of CSEDataGrid).Single))
            ' Showing the contact detail view moves the bar's selection to Contacts. The View menu
            ' command must then move it back to Projects.
            s.App.UIContactManager.ShowDetailView()
            Assert.True(bar.Groups("Contacts").Selected)
            s.Run(Sub() s.App.ExecuteCommand("act-ui://com.act/application/menu/View/Projects"))
            Assert.True(bar.Groups("Projects").Selected)
        End Using
    End Sub

    ''' <summary>A new record of the contact in the table's record form, as the grid's Add opens it.</summary>
    Friend Shared Function RecordForm(ByVal p As RecordProjects, ByVal Contact As Act.Framework.Contacts.Contact, ByRef Record As Act.Framework.CustomEntities.CustomSubEntity) As SubEntityForm
        ' The new row is linked to the contact and saved before the form opens, so it already
        ' counts among the contact's records. In the store test, this makes Brown's count 2.
        Record = p.Projects.CreateRow
        Record.SetContacts(p.Manager.ActFwk.Contacts.GetContactAsContactList(Contact))
        Record.Update()
        Dim form As SubEntityForm = p.Screen.EntityForm
        ' The record is fetched again by ID through the table's manager. The form's list then
        ' holds exactly that one entity, and SubEntity is its only entry.
        form.SubEntityList = p.Projects.Manager.GetCustomEntitiesByID(Nothing, New Guid() {Record.ID})
        form.SubEntity = form.SubEntityList(0)
        ' Show is non-modal, so the test keeps running and can drive the form's controls while it
        ' is open.
        form.Show()
        Return form
    End Function

    <Fact>
    Public Sub TheRecordFormStoresWhatIsTypedAndTheCountCalculationFillsTheContactsField()
        Using p As New RecordProjects
            Dim brown = p.Contact("Brown")
            p.AddProject("Roof", 100, brown)
            ' The detail view is shown first, so the form opens over a contact whose Projects tab
            ' is already up.
            ShowContact(p, brown)
            Dim record As Act.Framework.CustomEntities.CustomSubEntity = Nothing
            Dim form As SubEntityForm = RecordForm(p, brown, record)
            ' Each field shows its name and an input of the screen's width that Admin can type into.
            For Each cell As ACTFieldControl In Cells(form)
                Assert.Equal(cell.Field.DisplayName, cell.FieldControl.Label.Text)
                Assert.Equal(cell.ControlItem.FieldControlWidth, cell.InputControl.Width)
                Assert.False(CType(cell.InputControl, NuPicklistControl).TextBox.ReadOnly)
            Next
            Type(form, "Project Name", "Bridge")
            ' Letters cannot be stored in the currency field: leaving it says so.
            p.Session.Run(Sub() Type(form, "Budget", "abc"))
            Assert.StartsWith("There was an error saving the field value.", p.Session.Errors.Single)
            ' Retyping a valid amount clears the bad input, so OK can then save the record.
            Type(form, "Budget", "250")
            p.Session.Run(Sub() CType(form.AcceptButton, Button).PerformClick())
            Assert.Equal("", String.Join(vbLf, p.Session.Messages.Concat(p.Session.Errors)))
            Assert.False(form.Visible)
            ' The record is read back by ID so the assertion sees the stored values and not the
            ' form's in-memory entity.
            Dim saved = p.Projects.Manager.GetCustomEntitiesByID(Nothing, New Guid() {record.ID})(0)
            Assert.Equal("Bridge|250", p.Field("Project Name").GetValue(saved) & "|" & p.Field("Budget").GetValue(saved))
            ' The expected value is 2 because Brown has "Roof" from AddProject plus the record
            ' RecordForm created. The contact is loaded again so its field shows the calculated
            ' value.
            Assert.Equal("2", CStr(p.Manager.ATM(MetaDataManager.EntityTypes.Contact).GetField("Project Count").GetValue(p.Contact("Brown"))))
        End Using
    End Sub

    ''' <summary>Shows the contact's detail view (and so its tabs) and hands back the Projects tab's grid.</summary>
    Friend Shared Function ShowContact(ByVal p As RecordProjects, ByVal Contact As Act.Framework.Contacts.Contact) As CSEDataGrid
        ' Making the contact current and showing the view both happen inside Run, so any error
        ' lands in Errors, which the next line requires to be empty.
        p.Session.Run(Sub()
                          p.Session.App.ApplicationState.CurrentContact = Contact
                          p.Session.App.ShowView("Act.UI.IContactDetailView")
                      End Sub)
        Assert.Empty(p.Session.Errors)
        Return TabGrid(p)
    End Function

    ''' <summary>The filter a user sets on a column through the grid's filter dialog.</summary>
    Friend Shared Sub Filter(ByVal Grid As CSEDataGrid, ByVal Caption As String, ByVal Value As String)
        Dim column As UltraGridColumn = RecordTests.Column(Grid, Caption)
        ' The grid's non-public SetFilter is invoked through reflection with an Equals condition
        ' on the column. If the method is renamed, GetMethod returns Nothing and the call throws.
        GetType(UltraGrid).GetMethod("SetFilter", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Grid.Grid, New Object() {column, New FilterCondition(FilterComparisionOperator.Equals, Value)})
    End Sub

    <Fact>
    Public Sub TheGridFiltersAndExportsAndItsColumnLayoutSurvivesANewLogon()
        Using p As New RecordProjects
            Dim brown = p.Contact("Brown")
            p.AddProject("Roof", 100, brown)
            p.AddProject("Garden", 50, brown)
            Dim grid As CSEDataGrid = ShowContact(p, brown)
            ' Rows sorts the names, so "Garden" comes before "Roof" whatever the grid's order.
            Assert.Equal({"Garden", "Roof"}, Rows(grid))

            ' Filter: kept as XML on the relationship, told in the footer.
            Filter(grid, "Project Name", "Roof")
            ' The filtered-out row stays in Rows but is hidden, so only one row is not Hidden.
            Assert.Equal(1, grid.Grid.Rows.Cast(Of UltraGridRow).Count(Function(r) Not r.Hidden))
            Assert.Contains("<ColumnFilter Column=""Project Name""", p.ContactLink.GridFilter)
            ' The footer text must not be empty once a filter is set.
            Assert.NotEqual("", grid.Controls.Find("lblFooterText", True)(0).Text)

            ' Office is registered (the README's setup step): its buttons show. Export to Excel: the file
            ' chosen in the save dialog holds the rows.
            Assert.True(Item(grid, "btnExportToExcel").Available AndAlso Item(grid, "btnMergeToWord").Available)
            ' The export goes into the session's folder, so the file is kept apart from other
            ' runs.
            Dim file As String = IO.Path.Combine(p.Session.Folder, "Projects Export.xls")
            ' The second lambda sees each form opened during the click and acts only on the save
            ' dialog.
            p.Session.Run(Sub() Click(grid, "btnExportToExcel"), Sub(f)
                                                                      If f.GetType.Name <> "DialogForm" Then Return
                                                                      ' Mono's save dialog: the file name typed, then Save.
                                                                      f.Controls.OfType(Of ComboBox).Where(Function(c) c.GetType Is GetType(ComboBox)).ElementAt(1).Text = file
                                                                      f.Controls.OfType(Of Button).First(Function(b) b.Text = "Save").PerformClick()
                                                                  End Sub)
            ' "Garden" must be absent from the file, so the export writes only the rows left by
            ' the filter.
            Assert.Contains("Roof", IO.File.ReadAllText(file))
            Assert.DoesNotContain("Garden", IO.File.ReadAllText(file))
            ' Column width: the width dragged is kept for the relationship's grid.
            Dim dragged As New DataGridViewTextBoxColumn With {.Tag = Column(grid, "Budget"), .Width = 222}
            GetType(UltraGrid).GetMethod("View_ColumnWidthChanged", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(grid.Grid, New Object() {grid.Grid, New DataGridViewColumnEventArgs(dragged)})
            ' The width is recorded on the relationship's child grid columns, which is where it is
            ' kept across logons.
            Assert.Equal(222, p.ContactLink.ChildGridColumns.Single(Function(c) c.Field.DisplayName = "Budget").Width)

            ' LogOnAgain saves the metadata and reloads ContactLink, so the grid shown next gets
            ' its width from the saved relationship.
            p.LogOnAgain()
            ' The contact is fetched again because the new logon has its own framework objects.
            grid = ShowContact(p, p.Contact("Brown"))
            Dim budget As UltraGridColumn = Column(grid, "Budget")
            Assert.Equal(222, budget.Width)
        End Using
    End Sub

    <Fact>
    Public Sub ADoubleClickedRowOpensItsRecordAndDeleteRemovesTheSelectedRows()
        Using p As New RecordProjects
            Dim brown = p.Contact("Brown")
            Dim roof = p.AddProject("Roof", 100, brown)
            p.AddProject("Garden", 50, brown)
            Dim grid As CSEDataGrid = ShowContact(p, brown)
            ' Selecting the row gives the view a SelectedRows entry whose index the double-click
            ' below uses.
            Dim row As UltraGridRow = RowOf(grid, roof)
            row.Selected = True
            Dim view As DataGridView = grid.Grid.Controls.OfType(Of DataGridView).Single
            ' The double-click is raised on the UltraGrid's single inner DataGridView, at column 0
            ' of the selected row's index, the same way a mouse double-click reaches it.
            p.Session.Run(Sub() DesignerDialogs.Raise(view, "OnCellDoubleClick", New DataGridViewCellEventArgs(0, view.SelectedRows(0).Index)))
            ' Single requires exactly one record form open, the one the double-click opened.
            Dim opened As SubEntityForm = Application.OpenForms.OfType(Of SubEntityForm).Single
            Assert.Equal(roof.ID, opened.SubEntity.ID)
            opened.Close()

            ' Answer:=DialogResult.Yes confirms the delete prompt, and Messages records the prompt
            ' text.
            p.Session.Run(Sub() Click(grid, "btnDelete"), Answer:=DialogResult.Yes)
            Assert.Equal({"Are you sure you want to delete the selected item(s)?"}, p.Session.Messages)
            ' Only the selected "Roof" row is deleted, and the grid reloads to show "Garden"
            ' alone.
            Assert.Equal({"Garden"}, Rows(grid))
        End Using
    End Sub

    ''' <summary>
    ''' The dashboard's Custom Sub Entity component inside ACT!: it lists the table's rows
    ''' with their contact's fields, and a double-click opens the row in the Designer's record form.
    ''' </summary>
    <Fact>
    Public Sub TheDashboardsCustomTablePanelListsTheRowsAndOpensOneInTheRecordForm()
        Using p As New RecordProjects
            Dim roof = p.AddProject("Roof", 100, p.Contact("Brown"))
            ' The panel's globals are pointed at this session's framework and UI. The Finally
            ' block resets both to Nothing so later tests do not use a disposed session.
            WelvoVia.ACTPanels.Globals.SetACTApp(p.Manager.ActFwk)
            WelvoVia.ACTPanels.Globals.SetACTUI(p.Session.App)
            Try
                Dim c As New WelvoVia.ACTPanels.CustomSubEntityInfo With {.SubEntityName = "Projects", .UserNames = {"Admin User"}}
                Dim Name As WelvoVia.ACTPanels.ACTField = c.Fields.Cast(Of WelvoVia.ACTPanels.ACTField).First(Function(f) f.DisplayName = "Contact")
                ' Single requires exactly one row, "Roof", the only record in the table.
                Dim Row As Object = c.Components.Cast(Of Object).Single
                ' The Contact field resolves the row's linked contact to the demo contact's full
                ' name.
                Assert.Equal("Lucas Brown", Name.Value(Row))
                p.Session.Run(Sub() c.DoubleClickAction(Row))
                Dim opened As SubEntityForm = Application.OpenForms.OfType(Of SubEntityForm).Single
                Assert.Equal(roof.ID, opened.SubEntity.ID)
                opened.Close()
            Finally
                WelvoVia.ACTPanels.Globals.SetACTApp(Nothing)
                WelvoVia.ACTPanels.Globals.SetACTUI(Nothing)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub AContactsTabListsItsProjectsAndFollowsTheCurrentContact()
        Using p As New RecordProjects
            Dim brown = p.Contact("Brown"), chen = p.Contact("Chen")
            p.AddProject("Roof", 100, brown)
            p.AddProject("Garden", 50, chen)
            ' The same steps as ShowContact, written inline here because the grid is checked on
            ' its own before TabGrid is used.
            p.Session.Run(Sub()
                              p.Session.App.ApplicationState.CurrentContact = brown
                              p.Session.App.ShowView("Act.UI.IContactDetailView")
                          End Sub)
            Assert.Empty(p.Session.Errors)
            Dim grid As CSEDataGrid = TabGrid(p)
            Assert.Equal({"Roof"}, Rows(grid))
            ' Its tool strip shows on the tab: painted in a colour of its own, not black.
            Dim strip As Control = grid.Controls.Find("tsMainToolStrip", True).Single
            Using shot As New Bitmap(strip.Width, strip.Height)
                strip.DrawToBitmap(shot, New Rectangle(Point.Empty, strip.Size))
                ' The pixel is taken 2 pixels in from the right edge, at half height. There the
                ' strip's own background shows, not a button.
                Dim back As Color = shot.GetPixel(strip.Width - 2, strip.Height \ 2)
                ' The pixel must be fully opaque and not black. back.ToString is the failure
                ' message, so a failure shows the colour found.
                Assert.True(back.A = 255 AndAlso back.ToArgb <> Color.Black.ToArgb, back.ToString)
            End Using
            ' The current contact is changed without showing the view again. The same grid must
            ' reload with Chen's project.
            p.Session.App.ApplicationState.CurrentContact = chen
            Assert.Equal({"Garden"}, Rows(grid))
            ' Shown again, the view has its new tab; the old one, disposed, is gone.
            p.Session.Run(Sub() p.Session.App.ShowView("Act.UI.IContactDetailView"))
            ' TabGrid's Single would throw if the old tab were still listed next to the new one.
            Assert.Equal({"Garden"}, Rows(TabGrid(p)))
            ' The designer manager must hold just the one tab, so tabs from earlier views are not
            ' piling up.
            Assert.Single(p.Session.App.UILayoutDesignerManager.Tabs)
        End Using
    End Sub

    <Fact>
    Public Sub TheLookupMenuListsTheRecordsWhoseFieldHoldsTheValue()
        Using p As New RecordProjects
            Dim brown = p.Contact("Brown")
            p.AddProject("Roof", 100, brown)
            p.AddProject("Garden", 50, brown)
            ' ShowInLookupMenu makes the Lookup/Projects command available.
            p.Projects.ShowInLookupMenu = True
            Dim found As List(Of String) = Nothing
            p.Session.Run(Sub() p.Session.App.ExecuteCommand("act-ui://com.act/application/menu/Lookup/Projects"),
                          Sub(f)
                              If TypeOf f IsNot Lookup Then Return
                              ' The combo's items are Field objects, so the item is chosen by the
                              ' Field itself and not by its name.
                              CType(f.Controls.Find("cboField", True)(0), ComboBox).SelectedItem = p.Field("Project Name")
                              f.Controls.Find("txtValue", True)(0).Text = "Roof"
                              DesignerDialogs.Click(f, "lnkFind")
                              ' The rows are read before Close, while the dialog's grid still
                              ' exists.
                              found = Rows(f.Controls.OfType(Of CSEDataGrid).Single)
                              f.Close()
                          End Sub)
            Assert.Empty(p.Session.Errors)
            Assert.Equal({"Roof"}, found)
        End Using
    End Sub

    <Fact>
    Public Sub ReplaceFieldValuesWritesTheValueIntoTheSelectedRecords()
        Using p As New RecordProjects
            Dim brown = p.Contact("Brown")
            Dim roof = p.AddProject("Roof", 100, brown)
            Dim garden = p.AddProject("Garden", 50, brown)
            Dim grid As CSEDataGrid = ShowContact(p, brown)
            ' Only "Roof" is selected, so "Garden" must keep its budget of 50.
            RowOf(grid, roof).Selected = True
            p.Session.Run(Sub() Click(grid, "mnuReplaceFieldValues"),
                          Sub(f)
                              If TypeOf f IsNot ReplaceField Then Return
                              CType(f.Controls.Find("cboField", True)(0), ComboBox).SelectedItem = p.Field("Budget")
                              f.Controls.Find("txtValue", True)(0).Text = "999"
                              CType(f.AcceptButton, Button).PerformClick()
                          End Sub)
            Assert.Empty(p.Session.Errors)
            ' Each record is read again by ID so the stored value is checked and not the grid's
            ' copy.
            Dim budget = Function(r As Act.Framework.CustomEntities.CustomSubEntity) CStr(p.Field("Budget").GetValue(p.Projects.Manager.GetCustomEntitiesByID(Nothing, New Guid() {r.ID})(0)))
            Assert.Equal("999|50", budget(roof) & "|" & budget(garden))
        End Using
    End Sub

    ''' <summary>The list view's grid (View/Projects, Chen the current contact) with this record's row selected.</summary>
    Friend Shared Function ListViewRow(ByVal p As RecordProjects, ByVal Record As Act.Framework.CustomEntities.CustomSubEntity) As CSEDataGrid
        Dim s As DesignerSession = p.Session
        ' Chen is made current while the record belongs to Brown. The list shows the table's rows
        ' whatever the current contact, and GoToContact must then switch from Chen to Brown, which
        ' makes the change visible.
        p.Projects.ShowListView = True
        s.App.ApplicationState.CurrentContact = p.Contact("Chen")
        s.Run(Sub() s.App.ExecuteCommand("act-ui://com.act/application/menu/View/Projects"))
        Dim grid As CSEDataGrid = CType(s.App.CurrentView, TableList).Controls.OfType(Of CSEDataGrid).Single
        RowOf(grid, Record).Selected = True
        Return grid
    End Function

    ''' <summary>Asserts that the last step showed the contact's detail view without error.</summary>
    Friend Shared Sub AssertShows(ByVal p As RecordProjects, ByVal Contact As Act.Framework.Contacts.Contact)
        Assert.Empty(p.Session.Errors)
        ' IDs are compared because the current contact is not necessarily the same object that the
        ' test holds.
        Assert.Equal(Contact.ID, p.Session.App.ApplicationState.CurrentContact.ID)
        Assert.Equal("Act.UI.IContactDetailView", p.Session.App.CurrentViewName)
    End Sub

    <Fact>
    Public Sub GoToContactShowsTheContactOfTheSelectedRecord()
        Using p As New RecordProjects
            Dim brown = p.Contact("Brown")
            Dim grid As CSEDataGrid = ListViewRow(p, p.AddProject("Roof", 100, brown))
            p.Session.Run(Sub() Click(grid, "mnuGoToContact"))
            AssertShows(p, brown)
        End Using
    End Sub

    <Fact>
    Public Sub CopyAndPasteMakeACopyOfTheSelectedRecord()
        Using p As New RecordProjects
            Dim brown = p.Contact("Brown")
            Dim roof = p.AddProject("Roof", 100, brown)
            Dim grid As CSEDataGrid = ShowContact(p, brown)
            RowOf(grid, roof).Selected = True
            ' Copy and Paste run in one Run so both clicks act on the same selection and any error
            ' from either click is collected.
            p.Session.Run(Sub()
                              Click(grid, "mnuCopy")
                              Click(grid, "mnuPaste")
                          End Sub)
            Assert.Equal("", String.Join(vbLf, p.Session.Errors))
            Assert.Equal({"Roof", "Roof"}, Rows(grid))
            ' The copy is the one row whose ID differs from the original's.
            Dim copy = CType(grid.Grid.Rows.Cast(Of UltraGridRow).Single(Function(r) CType(r.ListObject, Act.Framework.CustomEntities.CustomSubEntity).ID <> roof.ID).ListObject, Act.Framework.CustomEntities.CustomSubEntity)
            ' The copy carries over the Budget, 100, as well as the name.
            Assert.Equal("100", CStr(p.Field("Budget").GetValue(copy)))
        End Using
    End Sub

End Class
