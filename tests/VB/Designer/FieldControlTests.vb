Imports Infragistics.Win.UltraWinGrid
Imports WelvoVia.Designer
Imports FieldType = WelvoVia.Designer.MetaDataManager.FieldDataTypes
Imports Record = Act.Framework.CustomEntities.CustomSubEntity

''' <summary>
''' The record form on the "Projects" table (RecordProjects) behind the licence check: the sum calculation,
''' the record form's field controls (memo, lookup, grid, related field, file link, static text and
''' picture) and the related-record tabs of the company and group detail views.
''' </summary>
Public Class FieldControlTests

    ''' <summary>The record form's cell of this name (the field's or relationship's name).</summary>
    Friend Shared Function Cell(ByVal Form As Form, ByVal Name As String) As ACTFieldControl
        ' Cells lists the form's field controls. Single throws if the name is missing or shared by
        ' two cells, so the names on a screen must be unique for this lookup.
        Return RecordTests.Cells(Form).Single(Function(c) c.Name = Name)
    End Function

    ''' <summary>The records a grid lists.</summary>
    Private Shared Function Ids(ByVal Grid As CSEDataGrid) As List(Of Guid)
        ' Each grid row's ListObject is a custom sub-entity. Its IDs, in row order, are compared
        ' with the expected records.
        Return Grid.Grid.Rows.Cast(Of UltraGridRow).Select(Function(r) CType(r.ListObject, Record).ID).ToList
    End Function

    ''' <summary>A new project of Brown's in the record form (RecordTests.RecordForm), with its name typed.</summary>
    Friend Shared Function NewProject(ByVal p As RecordProjects) As SubEntityForm
        Dim form As SubEntityForm = Nothing
        RecordTests.ShowContact(p, p.Contact("Brown"))
        ' RecordForm is called inside Session.Run. Error windows raised while the form opens are
        ' then closed and recorded in Errors, and message boxes are answered, so neither blocks
        ' the test.
        p.Session.Run(Sub() form = RecordTests.RecordForm(p, p.Contact("Brown"), Nothing))
        ' The joined error text is the assertion's message, so a failure shows what the Designer
        ' reported.
        Assert.True(p.Session.Errors.Count = 0, String.Join(vbLf, p.Session.Errors))
        RecordTests.Type(form, "Project Name", "Bridge")
        Return form
    End Function

    ''' <summary>The record in its screen's form, as the grid's double-click opens it.</summary>
    Private Shared Function Open(ByVal p As RecordProjects, ByVal Screen As Layout.Screen, ByVal Record As Record) As SubEntityForm
        Dim form As SubEntityForm = Nothing
        p.Session.Run(Sub()
                          ' This follows the grid's double-click. The screen's form gets a
                          ' one-record list fetched by ID, and that record is made current before
                          ' Show.
                          form = Screen.EntityForm
                          form.SubEntityList = Screen.Table.Manager.GetCustomEntitiesByID(Nothing, New Guid() {Record.ID})
                          form.SubEntity = form.SubEntityList(0)
                          form.Show()
                      End Sub)
        Assert.True(p.Session.Errors.Count = 0, String.Join(vbLf, p.Session.Errors))
        Return form
    End Function

    ''' <summary>OKs the record form and hands back its record as stored.</summary>
    Friend Shared Function Save(ByVal p As RecordProjects, ByVal Form As SubEntityForm) As Record
        ' OK is clicked inside Run, so any message box or error window the save raises is
        ' recorded. The next check treats either one as a failure.
        p.Session.Run(Sub() CType(Form.AcceptButton, Button).PerformClick())
        Dim shown As String = String.Join(vbLf, p.Session.Messages.Concat(p.Session.Errors))
        Assert.True(shown = "", shown)
        ' The record is fetched again by ID through the table's manager, so callers assert on the
        ' stored values.
        Return Form.Screen.Table.Manager.GetCustomEntitiesByID(Nothing, New Guid() {Form.SubEntity.ID})(0)
    End Function

    ''' <summary>Adds a field to the Projects table the way RecordProjects does, and to its screen at this row.</summary>
    Private Shared Function ScreenField(ByVal p As RecordProjects, ByVal Name As String, ByVal Type As FieldType, ByVal Row As Integer) As WelvoVia.Designer.Field
        Dim f As WelvoVia.Designer.Field = Nothing
        ' The Designer's field-type enum is cast by value to the framework's FieldDataType.
        ' AddField's result then goes through AddFieldToList, all inside Run so errors are
        ' recorded.
        p.Session.Run(Sub() f = p.Projects.AddFieldToList(p.Projects.AddField(Name, Name, Name, CType(Type, Act.Framework.Database.FieldDataType), True)))
        p.Screen.AddControl(New Layout.ControlItem(f, New Layout.TableLayoutPosition(Row, 0, 1, 1), p.Screen))
        Return f
    End Function

    ''' <summary>Clicks the field control's button (btnExtra) with OnForm answering the window it opens.</summary>
    Private Shared Sub Pick(ByVal p As RecordProjects, ByVal Cell As ACTFieldControl, ByVal OnForm As Action(Of Form))
        ' btnExtra is searched for anywhere inside the field control. The click runs inside Run so
        ' the window it opens reaches OnForm, and each caller's handler picks its window by type.
        p.Session.Run(Sub() CType(Cell.FieldControl.Controls.Find("btnExtra", True)(0), Button).PerformClick(), OnForm)
        Assert.Empty(p.Session.Errors)
    End Sub

    ''' <summary>Checks the item of this text in the picker's list and OKs it.</summary>
    Private Shared Sub Check(ByVal Picker As Form, ByVal Item As String)
        ' The picker must hold exactly one CheckedListBox. IndexOf gives -1 for a missing entry,
        ' and SetItemChecked then throws, so a wrong name fails the step.
        Dim list As CheckedListBox = Picker.Controls.OfType(Of CheckedListBox).Single
        list.SetItemChecked(list.Items.IndexOf(Item), True)
        CType(Picker.AcceptButton, Button).PerformClick()
    End Sub

    ''' <summary>
    ''' A project with budget 100 already exists and a new one of 250.5 is saved. The sum
    ''' calculation then writes 100 + 250.5 = 350.5 into the contact's currency field.
    ''' </summary>
    <Fact>
    Public Sub TheSumCalculationWritesTheBudgetsOfTheContactsProjectsIntoItsField()
        Using p As New RecordProjects
            p.AddProject("Roof", 100, p.Contact("Brown"))
            ' This creates the contact field the calculation writes into. The descriptor list is
            ' refreshed next so that GetField can find the new field.
            p.Session.Run(Sub() p.Manager.ActFwk.Fields.Save(New Act.Framework.Database.FieldDescriptor("Project Budget", "Project Budget", Act.Framework.RecordType.Contact, CType(FieldType.Currency, Act.Framework.Database.FieldDataType))))
            Dim contacts As ACTEntity = p.Manager.ATM(MetaDataManager.EntityTypes.Contact)
            contacts.RefreshFieldDescriptorList()
            ' Budget is summed over the contact's projects, reached through ContactLink, and the
            ' total is written to Project Budget.
            p.Manager.AddCalculation(New Calculation(p.Manager, "Sum of budgets", p.ContactLink, contacts.GetField("Project Budget"), p.Field("Budget"), Calculation.Operations.Sum))
            Dim form As SubEntityForm = NewProject(p)
            RecordTests.Type(form, "Budget", "250.5")
            Save(p, form)
            Assert.Equal(350.5D, CDec(contacts.GetField("Project Budget").GetValue(p.Contact("Brown"))))
        End Using
    End Sub

    <Fact>
    Public Sub TheRecordFormStoresTheMemoTypedAndShowsItsTextAndPicture()
        Using p As New RecordProjects
            Dim notes As WelvoVia.Designer.Field = ScreenField(p, "Notes", FieldType.Memo, 2)
            ' A ControlItem built from a String gives a static text cell, and one built from a
            ' Bitmap gives a static picture cell. The asserts find each cell by its control type.
            p.Screen.AddControl(New Layout.ControlItem("Site visit due", New Layout.TableLayoutPosition(3, 0, 1, 1), p.Screen))
            p.Screen.AddControl(New Layout.ControlItem(New Bitmap(20, 10), New Layout.TableLayoutPosition(4, 0, 1, 1), p.Screen))
            Dim form As SubEntityForm = NewProject(p)
            Assert.Equal("Site visit due", RecordTests.Cells(form).Single(Function(c) TypeOf c.FieldControl Is StaticTextFieldControl).FieldControl.Label.Text)
            ' The 20 by 10 size shows that the bitmap itself reached the cell's PictureBox.
            Assert.Equal(New Size(20, 10), CType(RecordTests.Cells(form).Single(Function(c) TypeOf c.FieldControl Is StaticPictureFieldControl).FieldControl.Controls.Find("picPicture", True)(0), PictureBox).Image.Size)
            ' The memo's input is a RichTextBox. The vbLf line break must survive the save
            ' unchanged.
            CType(Cell(form, "Notes").InputControl, RichTextBox).Text = "Two lanes" & vbLf & "steel"
            Assert.Equal("Two lanes" & vbLf & "steel", CStr(notes.GetValue(Save(p, form))))
        End Using
    End Sub

    <Fact>
    Public Sub LookupFieldsStoreTheContactAndCompanyPickedInTheirPickers()
        Using p As New RecordProjects
            p.Session.Run(Sub()
                              ' Each relationship adds a lookup field to Projects, one for a
                              ' contact and one for a company. The next lines place those fields
                              ' on the screen by name.
                              p.Manager.CreateNewRelationship("Main contact", MetaDataManager.EntityTypes.Contact, "Contact", "Projects", "Main Contact", "Contact", "Project Details")
                              p.Manager.CreateNewRelationship("Main company", MetaDataManager.EntityTypes.Company, "Company", "Projects", "Main Company", "Company", "Project Details")
                          End Sub)
            Assert.Empty(p.Session.Errors)
            p.Screen.AddControl(New Layout.ControlItem(p.Field("Main Contact"), New Layout.TableLayoutPosition(2, 0, 1, 1), p.Screen))
            p.Screen.AddControl(New Layout.ControlItem(p.Field("Main Company"), New Layout.TableLayoutPosition(3, 0, 1, 1), p.Screen))
            Dim form As SubEntityForm = NewProject(p)
            Dim chen = p.Contact("Chen")
            ' Each handler acts only on its own picker type, so any other window of the run passes
            ' through untouched. It ticks the entry by the name the list shows.
            Pick(p, Cell(form, "Main Contact"), Sub(f) If TypeOf f Is Act.UI.Contacts.ContactPickerDialog Then Check(f, chen.FullName))
            Pick(p, Cell(form, "Main Company"), Sub(f) If TypeOf f Is Act.UI.GroupCompanyPicker.SelectGroupCompanyDialog Then Check(f, "Summit Software"))
            Dim saved As Record = Save(p, form)
            Dim summit = p.Manager.ActFwk.Companies.GetCompanies(Nothing).Single(Function(c) c.Name = "Summit Software")
            ' Both IDs are joined with "|" into one comparison, so a failure shows both stored
            ' values together.
            Assert.Equal(chen.ID.ToString & "|" & summit.ID.ToString, p.Field("Main Contact").FieldDescriptor.GetValue(saved) & "|" & p.Field("Main Company").FieldDescriptor.GetValue(saved))
        End Using
    End Sub

    <Fact>
    Public Sub ATasksLookupStoresTheProjectPickedAndTheProjectsGridListsItsTasks()
        Using p As New RecordProjects
            Dim roof = p.AddProject("Roof", 100, p.Contact("Brown"))
            Dim link As Relationship = Nothing
            p.Session.Run(Sub()
                              ' This creates a Tasks table and a relationship from Projects to it.
                              ' The task side gets the lookup field (link.ChildTableField), and
                              ' the relationship placed on the project screen below shows its
                              ' tasks in a grid.
                              p.Manager.CTM.CreateNewTable("Tasks", "Tasks", Act.Framework.CustomEntities.ParentEntity.Contact)
                              link = p.Manager.CreateNewRelationship("Project tasks", MetaDataManager.EntityTypes.CustomEntity, "Projects", "Tasks", "Project", "Project Name", "")
                          End Sub)
            Assert.Empty(p.Session.Errors)
            Dim tasks As CustomTable = p.Manager.CTM("Tasks")
            ' After the refresh, the task table's descriptors include the related Budget field
            ' that the next lines look up.
            tasks.RefreshRelatedFields()
            Dim taskScreen As Layout.Screen = tasks.Screens(0)
            taskScreen.AddControl(New Layout.ControlItem(link.ChildTableField, New Layout.TableLayoutPosition(0, 0, 1, 1), taskScreen))
            Dim budget As WelvoVia.Designer.Field = tasks.FieldDescriptors.Single(Function(f) f.IsRelatedEntityField AndAlso f.FieldDescriptor.DisplayName = "Budget")
            taskScreen.AddControl(New Layout.ControlItem(budget, New Layout.TableLayoutPosition(1, 0, 1, 1), taskScreen))
            p.Screen.AddControl(New Layout.ControlItem(link, New Layout.TableLayoutPosition(2, 0, 1, 2), p.Screen))
            RecordTests.ShowContact(p, p.Contact("Brown"))

            ' A new task: its Project field's lookup picks the roof project.
            Dim task As Record = tasks.CreateRow
            ' The task is stored before its form opens, because Open fetches the record back by
            ' ID.
            task.Update()
            Dim form As SubEntityForm = Open(p, taskScreen, task)
            Pick(p, Cell(form, "Project"), Sub(f)
                                               If TypeOf f IsNot LookupForm Then Return
                                               ' Index 0 picks the first record listed. The assert
                                               ' below expects the roof project, so it must come
                                               ' first in the list.
                                               CType(f.Controls.Find("lstRecords", True)(0), ListBox).SelectedIndex = 0
                                               CType(f.AcceptButton, Button).PerformClick()
                                           End Sub)
            Assert.Equal(roof.ID.ToString, CStr(link.ChildTableField.FieldDescriptor.GetValue(Save(p, form))))

            ' The roof's form lists the task in its grid; the task, opened again, shows its project's budget.
            form = Open(p, p.Screen, roof)
            ' On the roof's form, the grid in the Project tasks cell must list exactly the saved
            ' task.
            Assert.Equal({task.ID}, Ids(Cell(form, "Project tasks").FieldControl.Controls.OfType(Of CSEDataGrid).Single))
            form.Close()
            form = Open(p, taskScreen, task)
            ' The task's related-field cell shows the roof project's budget of 100 as text.
            Assert.Equal("100", RecordTests.Cells(form).Single(Function(c) TypeOf c.FieldControl Is RelatedEntityFieldControl).InputControl.Text)
            form.Close()
        End Using
    End Sub

    <Fact>
    Public Sub AFileLinkFieldStoresTheFilePickedInTheFileDialog()
        Using p As New RecordProjects
            ' The Url field type is used for the file link. An empty file in the session folder
            ' gives the dialog a real file to pick.
            Dim drawing As WelvoVia.Designer.Field = ScreenField(p, "Drawing", FieldType.Url, 2)
            Dim file As String = IO.Path.Combine(p.Session.Folder, "Bridge.dwg")
            IO.File.WriteAllText(file, "")
            Dim form As SubEntityForm = NewProject(p)
            Pick(p, Cell(form, "Drawing"), Sub(f)
                                               If f.GetType.Name <> "DialogForm" Then Return
                                               ' Mono's open dialog: the file name typed, then Open.
                                               f.Controls.OfType(Of ComboBox).Where(Function(c) c.GetType Is GetType(ComboBox)).ElementAt(1).Text = file
                                               f.Controls.OfType(Of Button).First(Function(b) b.Text = "Open").PerformClick()
                                           End Sub)
            Assert.Equal("file://" & file, CStr(drawing.GetValue(Save(p, form))))
        End Using
    End Sub

    <Fact>
    Public Sub TheRecordManagerChosenIsStoredInTheRecord()
        Using p As New RecordProjects
            ' The demo's Service Call table has a record manager.
            Dim calls As CustomTable = p.Manager.CTM("SERVICECALL")
            ' The new screen is bound to the Service Call table and holds only the Record Manager
            ' field, so the form has a single cell.
            Dim screen As Layout.Screen = p.Manager.LayoutManager.AddScreen("Call Details")
            screen.Table = calls
            screen.AddControl(New Layout.ControlItem(calls.GetField("Record Manager"), New Layout.TableLayoutPosition(0, 0, 1, 1), screen))
            ' A demo Service Call record is fetched by its fixed ID and opened as the grid would
            ' open it.
            Dim form As SubEntityForm = Open(p, screen, calls.Manager.GetCustomEntitiesByID(Nothing, New Guid() {New Guid("d0000000-0000-0000-0000-000000000001")})(0))
            Dim manager As ComboBox = CType(RecordTests.Cells(form).Single.InputControl, ComboBox)
            Assert.Equal("Maria Lopez", manager.SelectedItem)
            manager.SelectedItem = "Sam Carter"
            ' The saved record's MANAGERUSERNAME column must hold the user chosen in the combo
            ' box.
            Assert.Equal("Sam Carter", Save(p, form).Fields("MANAGERUSERNAME", True))
        End Using
    End Sub

    ''' <summary>Shows the company or group detail view and hands back the grid of its Sites tab.</summary>
    Private Shared Function SitesTab(ByVal p As RecordProjects, ByVal Kind As ACTTabPage.EntityTypes) As CSEDataGrid
        ' The view is named from the enum's text; for Company, the string is
        ' "Act.UI.ICompanyDetailView".
        p.Session.Run(Sub() p.Session.App.ShowView("Act.UI.I" & Kind.ToString & "DetailView"))
        Assert.True(p.Session.Errors.Count = 0, String.Join(vbLf, p.Session.Errors))
        ' The detail view must have exactly one ACTTabPage. Its parent type and caption show it is
        ' the tab of the Sites table.
        Dim tab As ACTTabPage = RecordTests.ViewTabs(p).OfType(Of ACTTabPage).Single
        Assert.Equal(Kind, tab.ParentEntity)
        Assert.Equal("Sites", tab.Text)
        Return tab.Controls.OfType(Of CSEDataGrid).Single
    End Function

    <Fact>
    Public Sub TheCompanyAndGroupDetailViewsHaveATabOfTheirSites()
        Using p As New RecordProjects
            Dim fwk As Act.Framework.ActFramework = p.Manager.ActFwk
            ' The Sites table's parents are combined with Or, so its records can be linked to
            ' companies and to groups.
            p.Session.Run(Sub() p.Manager.CTM.CreateNewTable("Sites", "Sites", Act.Framework.CustomEntities.ParentEntity.Company Or Act.Framework.CustomEntities.ParentEntity.Group))
            Dim sites As CustomTable = p.Manager.CTM("Sites")
            ' With both tab flags on, the company view and the group view each get a Sites tab.
            sites.ShowCompanyTab = True
            sites.ShowGroupTab = True
            Dim companies = fwk.Companies.GetCompanies(Nothing), group = fwk.Groups.GetGroups(Nothing)(0)
            ' Both rows are stored before their links are set. The first site goes to the first
            ' company and to the group; the second goes only to the second company.
            Dim harbor As Record = sites.CreateRow, pier As Record = sites.CreateRow
            harbor.Update()
            pier.Update()
            harbor.SetCompanies(fwk.Companies.GetCompanyAsCompanyList(companies(0)))
            harbor.SetGroups(fwk.Groups.GetGroupAsGroupList(group))
            pier.SetCompanies(fwk.Companies.GetCompanyAsCompanyList(companies(1)))

            p.Session.App.ApplicationState.CurrentCompany = companies(0)
            Dim grid As CSEDataGrid = SitesTab(p, ACTTabPage.EntityTypes.Company)
            Assert.Equal({harbor.ID}, Ids(grid))
            ' Changing the current company refills the same grid without reopening the view. It
            ' then lists only the second site.
            p.Session.App.ApplicationState.CurrentCompany = companies(1)
            Assert.Equal({pier.ID}, Ids(grid))
            p.Session.App.ApplicationState.CurrentGroup = group
            ' The group view lists only the first site, since it is the one linked to the group.
            Assert.Equal({harbor.ID}, Ids(SitesTab(p, ACTTabPage.EntityTypes.Group)))
        End Using
    End Sub

End Class
