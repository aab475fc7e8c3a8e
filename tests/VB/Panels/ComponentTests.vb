Imports System.IO
Imports System.Xml
Imports Act.Framework.Lookups
Imports WelvoVia
Imports WelvoVia.ACTPanels
Imports ACTGlobals = WelvoVia.ACTPanels.Globals

''' <summary>
''' Each ACT! component in an ACT Panel, refreshed as the dashboard refreshes
''' it, lists in the ACT! list style the demo records that its preferences select.
''' </summary>
Public Class ComponentTests
    Implements IClassFixture(Of DemoDashboard)

    ''' <summary>
    ''' Shared by the Opportunity and Product cases so both filter on the same three user names,
    ''' which are also exactly the rows the User case expects.
    ''' </summary>
    Private Shared ReadOnly Everyone As String() = {"Admin User", "Maria Lopez", "Sam Carter"}

    ''' <summary>
    ''' The parameter exists only so xUnit builds one DemoDashboard (demo database, plug-ins, logon)
    ''' before the first test of this class; it is not stored, because the tests reach the logged-on
    ''' application through shared globals.
    ''' </summary>
    Public Sub New(ByVal Demo As DemoDashboard)
    End Sub

    ''' <summary>A criteria line as the lookup dialog builds it.</summary>
    Public Shared Function Line(ByVal Entity As String, ByVal Column As String, ByVal Op As OperatorEnum, ByVal Value As Object) As Criteria
        ' Entity and column are resolved through the running application's lookup manager, so Line
        ' works only after the fixture has logged on.
        Dim Lookups As LookupManager = ACTGlobals.ACTApp.Lookups
        ' The column is the first whose display name matches exactly; a name that matches none
        ' makes First throw instead of yielding a criteria with no field.
        Return New Criteria(LogicalOperator.None, 0, 0, Lookups.GetColumnsByEntity(Lookups.GetEntityByName(Entity)).First(Function(c) c.DisplayName = Column), Op, Value)
    End Function

    ''' <summary>A query component read back from a saved dashboard holding the lookup as the dialog saves it.</summary>
    Public Shared Function Saved(ByVal Component As IDataComponent, ByVal Element As String, ByVal ParamArray Lines() As Criteria) As IDataComponent
        Dim m As New MemoryStream
        ' ACT!'s own SaveLookupCriteria writes the lines, so the component later reads the same
        ' format the lookup dialog stores, not fields set in code.
        ACTGlobals.ACTApp.Lookups.SaveLookupCriteria(Lines, m)
        Dim sw As New StringWriter
        Using xw As XmlWriter = XmlWriter.Create(sw)
            xw.WriteStartElement("ACTComponent")
            xw.WriteStartElement(Element)
            ' The serialized criteria become the Data attribute of the element named by Element,
            ' nested in an ACTComponent element.
            xw.WriteAttributeString("Data", Text.Encoding.ASCII.GetString(m.ToArray))
        End Using
        ' The component reads the XML only after the Using block has disposed the writer, which
        ' flushes it and closes both open elements; reading sw inside the block could give
        ' incomplete XML.
        Component.Deserialize(XmlReader.Create(New StringReader(sw.ToString)))
        ' The instance passed in is returned with its lookup loaded, so callers can write New ...
        ' inline.
        Return Component
    End Function

    ''' <summary>
    ''' Maps a theory row's Name to a component with the preferences that row's expected cells
    ''' assume; any name not listed, "User" among them, falls through to UserInfo.
    ''' </summary>
    Private Shared Function Component(ByVal Name As String) As IDataComponent
        Select Case Name
            Case "Activity"
                Return New ActivityInfo With {.UserNames = {"Maria Lopez", "Admin User"}, .Types = {"Call", "Meeting"}, .Status = "UnCleared", .Regardings = "renewal;review"}
            Case "History"
                Return New HistoryInfo With {.UserNames = {"Maria Lopez", "Sam Carter"}, .Types = {"Call Completed", "E-mail Sent"}}
            Case "Note"
                Return New NoteInfo With {.UserNames = {"Maria Lopez"}}
            Case "Opportunity"
                Return New OpportunityInfo With {.UserNames = Everyone, .Process = "Standard Sales", .ShowOpen = True, .ShowWon = True, .DateFrom = "Last 30 Days"}
            Case "Product"
                Return New ProductInfo With {.UserNames = Everyone, .Process = "Standard Sales", .ShowOpen = True, .Products = {"Support Plan"}}
            Case "Company"
                Return New CompanyInfo
            Case "Contacts By Group"
                ' The same group ID is stored by the group choice in HeaderToolTests after picking
                ' a group by its name, and AYesNoFieldIsListedAsCheckBoxes reuses it to get rows.
                Return New ContactByGroupInfo With {.GroupID = "30000000-0000-0000-0000-000000000001"}
            Case "Contact Query"
                Return Saved(New ContactQueryInfo, "ContactQuery", Line("CONTACT", "City", OperatorEnum.EqualTo, "Boston"))
            Case "Company Query"
                Return Saved(New CompanyQueryInfo, "CompanyQuery", Line("COMPANY", "Industry", OperatorEnum.EqualTo, "Software"))
            Case "Group Query"
                ' The expected group name starts with a capital T while the value is lowercase, so
                ' this case relies on Contains matching without regard to case.
                Return Saved(New GroupQueryInfo, "GroupQuery", Line("GROUP", "Group Name", OperatorEnum.Contains, "trade"))
            Case "Opportunity Query"
                Return Saved(New OpportunityQueryInfo, "OpportunityQuery", Line("OPPORTUNITY", "Stage", OperatorEnum.EqualTo, "Close"))
            Case "Custom Sub Entity"
                Dim c As New CustomSubEntityInfo With {.SubEntityName = "Service Call", .UserNames = {"Maria Lopez", "Sam Carter"}, .Operator = "=", .Value = "open"}
                ' The field list comes from the component's own SubEntityManager, so it is read
                ' once the instance exists; Cast throws on any item that is not an ACTField and
                ' First throws if no field is shown as "Status".
                c.Field = ACTComponentController.GetCustomSubEntityFields(c.SubEntityManager).Cast(Of ACTField).First(Function(f) f.FieldDescriptor.DisplayName = "Status")
                Return c
            Case "Synchronization"
                Return New SyncInfo
            Case Else
                Return New UserInfo
        End Select
    End Function

    ''' <summary>
    ''' Each row gives the component name, the caption of the column read, and the expected cell
    ''' texts sorted and joined by "|"; sorting keeps the check independent of row order.
    ''' </summary>
    <Theory>
    <InlineData("Activity", "Details", "Review the API integration plan|Two-year renewal with a store discount")>
    <InlineData("History", "Regarding", "Delivery schedule|Licence quote")>
    <InlineData("Note", "Regarding", "New office opens next quarter|Prefers calls in the morning")>
    <InlineData("Opportunity", "Company", "Northwind Traders|Summit Software")>
    <InlineData("Product", "Product Name", "Support Plan")>
    <InlineData("Company", "Company", "Blue Harbor Foods|Northwind Traders|Summit Software")>
    <InlineData("Contacts By Group", "Contact", "Laura Chen|Priya Patel")>
    <InlineData("Contact Query", "Contact", "David Miller|Laura Chen")>
    <InlineData("Company Query", "Company", "Summit Software")>
    <InlineData("Group Query", "Group Name", "Trade Show Leads")>
    <InlineData("Opportunity Query", "Contact", "Priya Patel")>
    <InlineData("Custom Sub Entity", "Subject (Service Call)", "Cold room alarm|Scanner driver update")>
    <InlineData("Synchronization", "# Syncs Completed", "0|3")>
    <InlineData("User", "Display Name", "Admin User|Maria Lopez|Sam Carter")>
    Public Sub TheComponentListsTheRecordsItsPreferencesSelect(ByVal Name As String, ByVal Caption As String, ByVal Expected As String)
        Dim c As IDataComponent = Component(Name)
        ' The key used here must equal the component's own Name, which ties each InlineData row to
        ' the component it means.
        Assert.Equal(Name, c.Name)
        ' The fixture sets the edition before any test, and each component must report IsAllowed
        ' under it.
        Assert.True(c.IsAllowed)
        Dim List As New ACTUltraListControl
        ' A group query has no default columns: the list's properties choose them.
        If Name = "Group Query" Then List.Columns = New ArrayList From {New ListColumn(ACTComponentController.GetField(ACTGlobals.ComponentTypes.Group, ACTComponentController.FieldNameType.Name, "TBL_GROUP.NAME"), 100)}
        ' Show waits until the panel stops refreshing, so the grid is filled when Column reads it.
        DemoDashboard.Show(c, List)
        ' Cell texts sort as strings: for Synchronization the cells "3" and "0" join as "0|3".
        Assert.Equal(Expected, String.Join("|", DemoDashboard.Column(List, Caption).OrderBy(Function(s) s)))
    End Sub

    ''' <summary>A lookup that matches no record lists no rows; it is not an invalid query.</summary>
    <Fact>
    Public Sub ALookupMatchingNoRecordListsNoRows()
        ' The driver gathers the texts of message boxes opened while it is in scope, so an error
        ' raised by the refresh would show up in d.Messages.
        Using d As New DialogDriver
            Dim List As New ACTUltraListControl
            DemoDashboard.Show(Saved(New ContactQueryInfo, "ContactQuery", Line("CONTACT", "City", OperatorEnum.EqualTo, "Atlantis")), List)
            Assert.Empty(DemoDashboard.Column(List, "Contact"))
            ' No message is what separates "no match" from an invalid query, which
            ' AnInvalidQueryShowsItsMessageAndTheDialogStaysOpen shows is reported in a message
            ' box.
            Assert.Empty(d.Messages)
        End Using
    End Sub

    ''' <summary>
    ''' A table made as the Designer makes it (ACT!'s CreateCustomSubEntity) lists the rows of the
    ''' current user's with the fields of each row's contact.
    ''' </summary>
    <Fact>
    Public Sub ACustomTableMadeByTheDesignerListsItsRowsWithTheirContacts()
        ' The table is added to the class fixture's shared database and is not removed, so it
        ' stays for the rest of this class's tests.
        ACTGlobals.ACTApp.CustomEntities.CreateCustomSubEntity("Projects", "Projects", Act.Framework.CustomEntities.ParentEntity.Contact, True)
        Dim c As New CustomSubEntityInfo With {.SubEntityName = "Projects"}
        ' GetContacts with both arguments Nothing returns every contact here, and the name filter
        ' keeps the two whose rows are expected.
        For Each Contact As Act.Framework.Contacts.Contact In ACTGlobals.ACTApp.Contacts.GetContacts(Nothing, Nothing).Where(Function(k) k.FullName = "Laura Chen" OrElse k.FullName = "David Miller")
            Dim Row As Act.Framework.CustomEntities.CustomSubEntity = c.SubEntityManager.CreateCustomEntity
            Row.SetContacts(ACTGlobals.ACTApp.Contacts.GetContactAsContactList(Contact))
            ' Update saves the row with its linked contact; without it the panel's query would not
            ' find the row.
            Row.Update()
        Next
        ' The contact's full-name field is given as a column so the grid has a "Contact" column to
        ' read for each row.
        Dim List As New ACTUltraListControl With {.Columns = New ArrayList From {New ListColumn(ACTComponentController.GetField(ACTGlobals.ComponentTypes.Contact, ACTComponentController.FieldNameType.Name, "TBL_CONTACT.FULLNAME"), 100)}}
        DemoDashboard.Show(c, List)
        ' One row per linked contact, so the two names come back once each.
        Assert.Equal("David Miller|Laura Chen", String.Join("|", DemoDashboard.Column(List, "Contact").OrderBy(Function(s) s)))
    End Sub

    ''' <summary>A yes/no field (the contact's Private) is a Boolean field, and the list shows it as check boxes.</summary>
    <Fact>
    Public Sub AYesNoFieldIsListedAsCheckBoxes()
        ' Unlike the other GetField calls, this looks the field up by display name.
        Dim YesNo As IField = ACTComponentController.GetField(ACTGlobals.ComponentTypes.Contact, ACTComponentController.FieldNameType.DisplayName, "Private")
        Assert.Equal(IField.DataTypes.Boolean, YesNo.DataType)
        Dim List As New ACTUltraListControl With {.Columns = New ArrayList From {New ListColumn(YesNo, 60)}}
        ' The group filter only supplies rows so the grid has a band holding the Private column.
        DemoDashboard.Show(New ContactByGroupInfo With {.GroupID = "30000000-0000-0000-0000-000000000001"}, List)
        Dim Grid As Infragistics.Win.UltraWinGrid.UltraGrid = List.Controls.OfType(Of Infragistics.Win.UltraWinGrid.UltraGrid).Single
        ' Single fails unless exactly one column carries the caption "Private".
        Assert.Equal(Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox, Grid.DisplayLayout.Bands(0).Columns.Cast(Of Infragistics.Win.UltraWinGrid.UltraGridColumn).Single(Function(c) c.Header.Caption = "Private").Style)
    End Sub

End Class
