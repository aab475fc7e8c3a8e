Imports System.Reflection
Imports System.IO
Imports WelvoVia.Designer
Imports FieldType = WelvoVia.Designer.MetaDataManager.FieldDataTypes

''' <summary>
''' Custom tables, their fields, relationships and screens, defined through Tools > Define
''' Custom Tables (DefineFields and its wizards) behind the licence check, in the database and the
''' metadata file, and there again at the next logon.
''' </summary>
Public Class DefineTablesTests

    ''' <summary>Opens Define Custom Tables with Projects (made first if Create) selected.</summary>
    Private Shared Sub OnProjects(ByVal Dialogs As DesignerDialogs, ByVal f As Form)
        ' Items are matched on DisplayName, and Single throws unless exactly one table is called
        ' Projects, so the table must already exist when this runs.
        Dim tables As ComboBox = DesignerDialogs.Find(Of ComboBox)(f, "cboTable")
        tables.SelectedItem = tables.Items.Cast(Of ACTEntity).Single(Function(t) t.DisplayName = "Projects")
    End Sub

    ''' <summary>Logs Maria on as the ACT! program does, with a custom table Projects made by the Designer's code.</summary>
    Friend Shared Function LogOnWithProjects(ByVal s As DesignerSession) As MetaDataManager
        ' Projects is created through CTM directly inside s.Run, without the dialogs, for tests
        ' that only need the table to exist.
        s.LogOn("Maria", "manager", "Standard")
        s.App.UIContactManager.ShowDetailView()
        Dim mm As MetaDataManager = CType(s.MetadataManager, MetaDataManager)
        s.Run(Sub() mm.CTM.CreateNewTable("Projects", "Projects", Act.Framework.CustomEntities.ParentEntity.Contact))
        Return mm
    End Function

    ''' <summary>Adds a field through the field wizard as the user fills it.</summary>
    Private Shared Sub AddField(ByVal Dialogs As DesignerDialogs, ByVal DefineFields As Form, ByVal Name As String, ByVal Type As FieldType, Optional ByVal Length As Integer = 0, Optional ByVal PickList As String = "", Optional ByVal Items As String = "", Optional ByVal LimitToList As Boolean = False)
        ' The handler is registered before the link is clicked because the wizard opens from that
        ' click. Length is set only when it is above 0, so Date and Number fields keep the
        ' dialog's default, while the pick-list name, the items and the limit box are always
        ' written, even when empty.
        Dialogs.Add("FieldWizard", Sub(w)
                                       DesignerDialogs.Find(Of TextBox)(w, "txtName").Text = Name
                                       DesignerDialogs.Find(Of ComboBox)(w, "cboType").SelectedItem = Type
                                       If Length > 0 Then DesignerDialogs.Find(Of NumericUpDown)(w, "nudLength").Value = Length
                                       DesignerDialogs.Find(Of ComboBox)(w, "cboPickList").Text = PickList
                                       DesignerDialogs.Find(Of TextBox)(w, "txtPickListItems").Text = Items
                                       DesignerDialogs.Find(Of CheckBox)(w, "chkLimitToList").Checked = LimitToList
                                       DesignerDialogs.OK(w)
                                   End Sub)
        DesignerDialogs.Click(DefineFields, "lnkAddField")
    End Sub

    <Fact>
    Public Sub ATableWithFieldsARelationshipAndAScreenIsDefinedAndListedAgainAfterANewLogon()
        Using s As New DesignerSession
            s.LogOn("Maria", "manager", "Standard")
            ' As the ACT! program does after logon.
            s.App.UIContactManager.ShowDetailView()
            Dim d As New DesignerDialogs
            ' Every later step runs inside the DefineFields handler because that dialog is open
            ' while they run; each nested dialog's handler is added just before the link that
            ' opens it.
            d.Add("DefineFields", Sub(f)
                                      d.Add("TableWizard", Sub(w)
                                                               DesignerDialogs.Find(Of TextBox)(w, "txtName").Text = "Projects"
                                                               DesignerDialogs.OK(w)
                                                           End Sub)
                                      ' The TableWizard makes Projects, and OnProjects selects it,
                                      ' so the fields added next go into that table.
                                      DesignerDialogs.Click(f, "lnkAddTable")
                                      OnProjects(d, f)
                                      AddField(d, f, "Project Name", FieldType.Character, Length:=80)
                                      AddField(d, f, "Start Date", FieldType.Date)
                                      AddField(d, f, "Budget", FieldType.Number)
                                      ' The items are separated by CRLF, one per line, and are
                                      ' checked below in ORDINAL order as Open then Closed.
                                      AddField(d, f, "Status", FieldType.Character, PickList:="Project Status", Items:="Open" & vbCrLf & "Closed", LimitToList:=True)
                                      Dim grid As Infragistics.Win.UltraWinGrid.UltraGrid = DesignerDialogs.Find(Of Infragistics.Win.UltraWinGrid.UltraGrid)(f, "grdFields")
                                      Dim shown As List(Of String) = grid.Rows.Cast(Of Infragistics.Win.UltraWinGrid.UltraGridRow).Select(Function(r) CType(r.ListObject, Designer.Field).DisplayName).ToList
                                      ' The four names must all be among the grid's rows; the grid
                                      ' may list other fields as well.
                                      Assert.Subset(shown.ToHashSet, {"Project Name", "Start Date", "Budget", "Status"}.ToHashSet)
                                      ' Each field type shows its own name.
                                      Assert.Equal({"Character", "Date", "Number"}, {"Project Name", "Start Date", "Budget"}.Select(Function(n) grid.Rows.Cast(Of Infragistics.Win.UltraWinGrid.UltraGridRow).Single(Function(r) CType(r.ListObject, Designer.Field).DisplayName = n).Cells("ACTFieldType").Text))

                                      d.Add("DefineRelationships", Sub(w)
                                                                       ' The relationship to Contact is keyed on a new
                                                                       ' field, Owner ID, which later appears as column
                                                                       ' CUST_OWNER_ID and in the table's field list.
                                                                       DesignerDialogs.Find(Of ComboBox)(w, "cboParent").SelectedItem = "Contact"
                                                                       DesignerDialogs.Find(Of ComboBox)(w, "cboKeyField").Text = "Owner ID"
                                                                       DesignerDialogs.Find(Of ComboBox)(w, "cboDisplayField").Text = "Contact"
                                                                       DesignerDialogs.Find(Of TextBox)(w, "txtName").Text = "Project Owner"
                                                                       DesignerDialogs.Click(w, "lnkAddRelationship")
                                                                       DesignerDialogs.OK(w)
                                                                   End Sub)
                                      DesignerDialogs.Click(f, "lnkDefineRelationships")

                                      d.Add("DefineScreens", Sub(w)
                                                                 DesignerDialogs.Find(Of TextBox)(w, "txtScreenName").Text = "Project Details"
                                                                 DesignerDialogs.Click(w, "lnkAddScreen")
                                                                 ' The row count of 8 must come back as NumRows after
                                                                 ' the next logon.
                                                                 DesignerDialogs.Find(Of NumericUpDown)(w, "nudRows").Value = 8
                                                                 Dim fields As CheckedListBox = DesignerDialogs.Find(Of CheckedListBox)(w, "clbFields")
                                                                 For i As Integer = 0 To fields.Items.Count - 1
                                                                     ' Only the four defined fields are checked, so Owner
                                                                     ' ID is left off the screen, and the screen's
                                                                     ' controls after the next logon are those four.
                                                                     If {"Project Name", "Start Date", "Budget", "Status"}.Contains(CType(fields.Items(i), Designer.Field).DisplayName) Then fields.SetItemChecked(i, True)
                                                                 Next
                                                                 DesignerDialogs.OK(w)
                                                             End Sub)
                                      DesignerDialogs.Click(f, "lnkDesignScreens")
                                  End Sub)
            ' RunMenu opens Tools > Define Custom Tables, and every handler registered above runs
            ' from within this call.
            d.RunMenu(s, "Tools/DefineCustomTables")
            Assert.Empty(s.Errors)
            ' Shown lists dialog names in the order they appeared; Updating and WelcomeWindow are
            ' filtered out so only the dialogs this flow opens are compared.
            Assert.Equal({"DefineFields", "TableWizard", "FieldWizard", "FieldWizard", "FieldWizard", "FieldWizard", "DefineRelationships", "DefineScreens"}, d.Shown.Where(Function(n) n <> "Updating" AndAlso n <> "WelcomeWindow"))

            ' Real columns in the database, the pick list on the Status field.
            Dim columns As DataColumnCollection = DesignerDialogs.Sql(s, "SELECT * FROM TBL_CUST_PROJECTS").Columns
            For Each c As String In {"CUST_PROJECT_NAME", "CUST_START_DATE", "CUST_BUDGET", "CUST_STATUS", "CUST_OWNER_ID"}
                Assert.True(columns.Contains(c), c)
            Next
            Assert.Equal({"Open", "Closed"}, DesignerDialogs.Sql(s, "SELECT i.VALUE FROM TBL_SYSFIELD f JOIN TBL_PICKLISTITEM i ON i.PICKLISTID = f.PICKLISTID WHERE f.COLUMNNAME = 'CUST_STATUS' ORDER BY i.ORDINAL").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
            ' The length of 80 given in the wizard must become the column's NVARCHAR(80).
            Assert.Equal("NVARCHAR(80)", DesignerDialogs.Sql(s, "SELECT PHYDATATYPE FROM TBL_SYSFIELD WHERE COLUMNNAME = 'CUST_PROJECT_NAME'").Rows(0)(0))
            Assert.True(CBool(DesignerDialogs.Sql(s, "SELECT p.LIMITTOLIST FROM TBL_SYSFIELD f JOIN TBL_PICKLIST p ON p.PICKLISTID = f.PICKLISTID WHERE f.COLUMNNAME = 'CUST_STATUS'").Rows(0)(0)))
            ' Backslashes are turned into slashes so a Windows-style path kept in MetadataFile
            ' opens on a system that separates folders with '/'.
            Dim metadata As String = File.ReadAllText(CStr(s.MetadataManager.MetadataFile).Replace("\", "/"))
            Assert.Contains("<Table Name=""Projects""", metadata)
            Assert.Contains("PicklistName=""Project Status"" IsLimitToList=""True""", metadata)
            Assert.Contains("<Screen Name=""Project Details""", metadata)
            ' Logging off and on again means the checks that follow read what was stored, not the
            ' objects of the first session.
            s.LogOff()

            s.LogOn("Maria", "manager", "Standard")
            Assert.Empty(s.Errors)
            Dim projects As CustomTable = s.MetadataManager.CTM.CustomTable("Projects")
            ' Owner ID is among the fields because the relationship created it.
            Assert.Subset(projects.FieldDescriptors.Select(Function(f) f.DisplayName).ToHashSet, {"Project Name", "Start Date", "Budget", "Status", "Owner ID"}.ToHashSet)
            Dim owner As Relationship = projects.Relationships.Single(Function(r) r.RelationshipName = "Project Owner")
            Assert.Equal("Contact", owner.ParentTableName)
            Assert.Equal("Owner ID", owner.ChildTableFieldName)
            Assert.Equal("Contact", owner.DisplayField)
            Dim screen As Layout.Screen = projects.Screens.Single(Function(x) x.Name = "Project Details")
            Assert.Equal(8, screen.NumRows)
            ' The names are sorted, so the order of the screen's controls does not matter.
            Assert.Equal({"Budget", "Project Name", "Start Date", "Status"}, screen.Controls.Select(Function(c) c.Field.DisplayName).OrderBy(Function(n) n))
        End Using
    End Sub

    <Fact>
    Public Sub AnEmptyOrDuplicateTableNameShowsWhyAndMakesNoTable()
        Using s As New DesignerSession
            s.LogOn("Maria", "manager", "Standard")
            s.App.UIContactManager.ShowDetailView()
            Dim d As New DesignerDialogs
            ' The names queue feeds one name to each wizard: "Projects" is accepted, then the
            ' empty name and the repeated "Projects" are refused; stillOpen records, for each try,
            ' whether the wizard was still open after OK.
            Dim names As New Queue(Of String)({"Projects", "", "Projects"})
            Dim stillOpen As New List(Of Boolean)
            d.Add("TableWizard", Sub(w)
                                     Dim closed As Boolean
                                     ' FormClosed sets the flag, so it is already true on the next
                                     ' line if OK closed the wizard.
                                     AddHandler w.FormClosed, Sub() closed = True
                                     DesignerDialogs.Find(Of TextBox)(w, "txtName").Text = names.Dequeue
                                     DesignerDialogs.OK(w)
                                     stillOpen.Add(Not closed)
                                     ' A refused wizard is closed here so the next lnkAddTable
                                     ' click can open a fresh one.
                                     If Not closed Then w.Close()
                                 End Sub)
            d.Add("DefineFields", Sub(f)
                                      For i As Integer = 1 To 3
                                          DesignerDialogs.Click(f, "lnkAddTable")
                                      Next
                                      f.Close()
                                  End Sub)
            d.RunMenu(s, "Tools/DefineCustomTables")
            ' The wizard stays open on a refused name, with the reason shown.
            Assert.Equal({False, True, True}, stillOpen)
            ' One error is expected for each refused name: the second, from the repeated name,
            ' says it already exists, and the count query finds only one Projects row.
            Assert.Equal(2, s.Errors.Count)
            Assert.All(s.Errors, Sub(e) Assert.StartsWith("There was an error creating the table.", e))
            Assert.Contains("already exists", s.Errors(1))
            Assert.Equal(1, DesignerDialogs.Sql(s, "SELECT COUNT(*) FROM TBL_SYSENTITY WHERE NAME = 'Projects'").Rows(0)(0))
        End Using
    End Sub


    <Fact>
    Public Sub QuickViewTurnsAFlagOfEveryTableOnByItsHeaderAndSavesOnClose()
        Using s As New DesignerSession
            Dim mm As MetaDataManager = LogOnWithProjects(s)
            ' ShowListView starts false, so the true read after the dialog can only come from the
            ' header double-click.
            Assert.False(mm.CTM.CustomTable("Projects").ShowListView)
            Dim d As New DesignerDialogs
            d.Add("QuickView", Sub(q)
                                   ' A double click on the List View column's header.
                                   Dim grid As Infragistics.Win.UltraWinGrid.UltraGrid = DesignerDialogs.Find(Of Infragistics.Win.UltraWinGrid.UltraGrid)(q, "grdData")
                                   ' The UltraGrid holds a DataGridView child; LineAt(0) gives the
                                   ' header line and ColumnAt maps each display index to a grid
                                   ' column, so the List View column is found by its key.
                                   Dim view As DataGridView = grid.Controls.OfType(Of DataGridView).Single
                                   Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic
                                   Dim header As Object = grid.GetType.GetMethod("LineAt", flags).Invoke(grid, New Object() {0})
                                   For i As Integer = 0 To view.ColumnCount - 1
                                       Dim c As Infragistics.Win.UltraWinGrid.UltraGridColumn = CType(grid.GetType.GetMethod("ColumnAt", flags).Invoke(grid, New Object() {header, i}), Infragistics.Win.UltraWinGrid.UltraGridColumn)
                                       ' Row index -1 in DataGridViewCellEventArgs stands for the
                                       ' header cell of column i.
                                       If c IsNot Nothing AndAlso c.Key = "ShowListView" Then grid.GetType.GetMethod("View_CellDoubleClick", flags).Invoke(grid, New Object() {view, New DataGridViewCellEventArgs(i, -1)})
                                   Next
                                   DesignerDialogs.OK(q)
                               End Sub)
            d.Add("DefineFields", Sub(f)
                                      ' The Tabs & Views link opens QuickView, whose OK saves the
                                      ' flag; DefineFields is closed afterwards.
                                      DesignerDialogs.Click(f, "lnkTabsViews")
                                      f.Close()
                                  End Sub)
            d.RunMenu(s, "Tools/DefineCustomTables")
            Assert.Empty(s.Errors)
            Assert.True(mm.CTM.CustomTable("Projects").ShowListView)
            ' The pattern allows other attributes between Name and ShowListViewInMenu.
            Assert.Matches("<Table Name=""Projects""[^>]* ShowListViewInMenu=""True""", File.ReadAllText(CStr(mm.MetadataFile).Replace("\", "/")))
        End Using
    End Sub

    <Fact>
    Public Sub FieldSecurityOfACustomFieldIsSetFromDefineFieldsAndReadAgainAtTheNextLogon()
        Using s As New DesignerSession
            LogOnWithProjects(s)
            Dim d As New DesignerDialogs
            d.Add("DefineFields", Sub(f)
                                      OnProjects(d, f)
                                      AddField(d, f, "Budget", FieldType.Number)
                                      Dim grid As Infragistics.Win.UltraWinGrid.UltraGrid = DesignerDialogs.Find(Of Infragistics.Win.UltraWinGrid.UltraGrid)(f, "grdFields")
                                      ' Budget's row is selected before Field Security is clicked,
                                      ' so the dialog applies to that field.
                                      grid.Rows.Cast(Of Infragistics.Win.UltraWinGrid.UltraGridRow).Single(Function(r) CType(r.ListObject, Designer.Field).DisplayName = "Budget").Selected = True
                                      d.Add("FieldSecurity", Sub(w)
                                                                 Dim page As UserControl = w.Controls.OfType(Of UserControl).Single
                                                                 ' The page lies below the dialog's title band.
                                                                 Assert.Equal(w.Controls.OfType(Of Panel).Single(Function(c) c.Dock = DockStyle.Top).Bottom, page.Top)
                                                                 Dim access As ComboBox = page.Controls.OfType(Of ComboBox).Single
                                                                 ' "ReadOnly" must reach the ACCESSTYPE column and,
                                                                 ' after the next logon, read back as
                                                                 ' AccessTypeNum.ReadOnly.
                                                                 access.SelectedItem = "ReadOnly"
                                                                 DesignerDialogs.OK(w)
                                                             End Sub)
                                      DesignerDialogs.Click(f, "lnkFieldSecurity")
                                      f.Close()
                                  End Sub)
            d.RunMenu(s, "Tools/DefineCustomTables")
            Assert.Empty(s.Errors)
            Assert.Equal({"DefineFields", "FieldWizard", "FieldSecurity"}, d.Shown.Where(Function(n) n <> "Updating" AndAlso n <> "WelcomeWindow"))
            Assert.Equal("ReadOnly", DesignerDialogs.Sql(s, "SELECT ACCESSTYPE FROM TBL_SYSFIELD WHERE COLUMNNAME = 'CUST_BUDGET'").Rows(0)(0))
            s.LogOff()

            s.LogOn("Maria", "manager", "Standard")
            Dim budget As Designer.Field = CType(s.MetadataManager, MetaDataManager).CTM.CustomTable("Projects").FieldDescriptors.Single(Function(x) x.DisplayName = "Budget")
            Assert.Equal(Act.Framework.MetaData.Column.AccessTypeNum.ReadOnly, budget.Field.AccessType)
        End Using
    End Sub

End Class
