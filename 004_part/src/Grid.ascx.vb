' A user control that lists records in an Infragistics grid. It can show custom sub-entity rows
' (the children of a contact, company, group or other sub-entity, or every row of one custom
' table), or a searchable picker of contacts, companies or groups. The host page sets
' Relationship, Table, ShowType and the current IDs on each request. Page_Load then runs
' LoadDataSource, which builds a DataSet and keeps it in session under a key made from the
' control's UniqueID. RefreshDataGrid binds the grid from that entry. The add, delete,
' change-columns and double-click handlers talk to popup pages through session entries and
' registered client scripts.
Imports WelvoVia.Designer
Imports System.Data
Imports System.Text
Imports Act.Framework
Imports Act.Framework.Contacts
Imports Act.Framework.Companies
Imports Act.Framework.Groups
Imports System.Drawing
Imports System.ComponentModel
Imports System.Web.UI.WebControls
Imports Infragistics.WebUI.UltraWebGrid
Imports Act.Framework.CustomEntities
Imports Act.Framework.MutableEntities
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports Act.Shared.Collections
Imports Act.Framework.Lookups
Imports Act.Framework.Database

Public Class Designer_Grid
    Inherits System.Web.UI.UserControl

    Protected WithEvents imgAdd As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents imgDelete As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents imgChangeColumns As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents txtSearchText As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents btnSearch As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lblSearchEmpty As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Filter As Global.System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' Column 0 of every table LoadDataSource builds is ID. RefreshDataGrid uses it as the data key
    ''' and hides it, and the delete and double-click handlers read it back through Cells(0).
    ''' </summary>
    Protected WithEvents grdData As Global.Infragistics.WebUI.UltraWebGrid.UltraWebGrid
    Protected WithEvents UpdatePanel As Global.System.Web.UI.UpdatePanel
    Protected WithEvents Main As Global.System.Web.UI.HtmlControls.HtmlGenericControl

#Region "Properties"
    ''' <summary>
    ''' Relationship, Table and ShowType belong to this grid. The page that loads the control sets
    ''' them through Rel, SetTable and SetShowType (a record form sets no table) on every request,
    ''' before the grid's Load and its event handlers run.
    ''' </summary>
    Public Relationship As Relationship
    Public Table As CustomTable
    Dim ACTApp As ActFramework
    ''' <summary>
    ''' These IDs and ParentID are GUID strings, parsed with New Guid, which throws on text that is
    ''' not a GUID. Only the ID that matches ShowType is read.
    ''' </summary>
    Public CurrentContactID As String
    Public CurrentCompanyID As String
    Public CurrentGroupID As String
    Public ParentID As String

    Public Enum ShowTypes
        ContactChildRecords
        CompanyChildRecords
        GroupChildRecords
        CSEChildRecords
        CustomTable
        Contacts
        Companies
        Groups
    End Enum
    ''' <summary>
    ''' Chooses the data path in LoadDataSource. The first five values list custom sub-entity rows
    ''' with add, delete and column buttons. The last three are pickers with a search box, where a
    ''' double-click hands the chosen ID back.
    ''' </summary>
    Public ShowType As ShowTypes

    ''' <summary>
    ''' Pixel sizes for the Main element, applied only when greater than zero and only on requests
    ''' that reload the data.
    ''' </summary>
    Public Width As Double
    Public Height As Double

    ''' <summary>
    ''' Read from the query string in Page_Load. The value "Return" makes a double-click hand the
    ''' row ID back instead of opening the record's form.
    ''' </summary>
    Public ReturnAction As String

    ''' <summary>
    ''' At most one of CEL and MEL is filled by LoadDataSource: CEL in the sub-entity modes, MEL in
    ''' the picker modes. Which one is set decides the table layout that gets built.
    ''' </summary>
    Dim CEL As CustomEntityList(Of CustomSubEntity) = Nothing
    Dim MEL As MutableEntityList = Nothing
    Dim DataSource As Object

    ''' <summary>
    ''' Set during Init to the page control whose ID is "ScriptManager", or Nothing when the page
    ''' has no such control.
    ''' </summary>
    Public Shadows Property ScriptManager() As System.Web.UI.ScriptManager


#Region " Properties Overriden From BasePage "
    ''' <summary>
    ''' Gets the current session profile.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>This property is shadowed in order to provide strong typing.</remarks>
    Protected ReadOnly Shadows Property Profile() As Web.Profile.DefaultProfile
        Get
            Return Context.Profile
        End Get
    End Property

    ''' <summary>
    ''' Gets the application instance for the associated request.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    Protected ReadOnly Shadows Property ApplicationInstance() As System.Web.HttpApplication
        Get
            Return Context.ApplicationInstance()
        End Get
    End Property

#End Region

    Public Shadows Property Rel() As Relationship
        Get
            Return Relationship
        End Get
        Set(ByVal value As Relationship)
            Relationship = value
        End Set
    End Property

    Public Shadows Property SetTable() As CustomTable
        Get
            Return Table
        End Get
        Set(ByVal value As CustomTable)
            Table = value
        End Set
    End Property

    Public Shadows Property SetShowType() As ShowTypes
        Get
            Return ShowType
        End Get
        Set(ByVal value As ShowTypes)
            ShowType = value
        End Set
    End Property


#End Region

#Region " EventArgs "

#Region " Event Wiring "
    ''' <summary>
    ''' Runs before Load, so the script manager is found before any Load code or event handler runs.
    ''' </summary>
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        Me.ScriptManager = CType(FindControlRecursive(Page, "ScriptManager"), System.Web.UI.ScriptManager)
    End Sub
#End Region

#Region " Page_Load "
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The framework instance is taken from DRARAVAN.Globals on every request, before
        ' LoadDataSource and the click handlers use ACTApp.
        ACTApp = DRARAVAN.Globals.ACTApp
        ReturnAction = Request.QueryString("ReturnAction")

        ' The search controls start hidden on the first request. LoadDataSource shows them in
        ' picker modes, and the view state keeps them shown on postbacks where it does not run.
        If Not IsPostBack Then
            txtSearchText.Visible = False
            btnSearch.Visible = False
            Filter.Visible = False
        End If

        ' Temp fix for the enter key
        '--------------------------------------------------------------------------------
        System.Web.UI.ScriptManager.RegisterClientScriptBlock(Me, [GetType](), "NoEnter", "<script type='text/javascript'> function noenter() {return !(window.event && window.event.keyCode == 13); } </script>", False)
        ' Pressing Enter in the search box posts back with the event target "press-enter" instead
        ' of submitting the form, and Page_Load treats that target as a request to reload.
        txtSearchText.Attributes.Add("onkeypress", "if (!noenter()) __doPostBack('press-enter', '')")
        '--------------------------------------------------------------------------------

        'Load the datasource only if not a postback
        If Not IsPostBack OrElse Session("RefreshGrid") = True OrElse Request.Form("__EVENTTARGET") = "press-enter" Then

            'Set width and height if used to call the control.
            If Width > 0 Then
                Main.Style("width") = CStr(Width) + "px"
            End If
            If Height > 0 Then
                Main.Style("height") = CStr(Height) + "px"
            End If

            ' Three triggers reload the data: the first request, the RefreshGrid flag set by
            ' imgChangeColumns_Click, and the Enter-key postback. Other postbacks rely on the
            ' session DataSet and the grid's own events.
            LoadDataSource()
        End If

        ' Cleared on every request, so a flag set by imgChangeColumns_Click causes exactly one
        ' reload, on the postback the dialog script submits.
        Session("RefreshGrid") = False
    End Sub
#End Region

#End Region

#Region " Page_Load Subs "

    ''' <summary>
    ''' Depth-first search that checks the control itself before its children and returns the first
    ''' match in that order. It returns Nothing when no control in the tree has the ID. Example: for
    ''' a page whose form holds a panel that contains the ScriptManager, the visits go page, form,
    ''' panel, ScriptManager.
    ''' </summary>
    Public Function FindControlRecursive(ByVal ctrl As System.Web.UI.Control, ByVal id As String) As System.Web.UI.Control
        If (ctrl.ID = id) Then
            Return ctrl
        End If

        Dim c As System.Web.UI.Control
        For Each c In ctrl.Controls
            Dim tmp As System.Web.UI.Control = FindControlRecursive(c, id)
            If (Not (tmp) Is Nothing) Then
                Return tmp
            End If
        Next
        Return Nothing
    End Function

#Region " LoadDataSource "
    ''' <summary>
    ''' Builds the DataSet for the current ShowType and stores it in session, but does not bind the
    ''' grid; RefreshDataGrid does that. The order is: parent record, then row list, then columns,
    ''' then one DataRow per record.
    ''' </summary>
    Private Sub LoadDataSource()
        Try
            ' After the ChangeColumns dialog, the grid is unbound first, so the rebuilt DataSet
            ' with its new column set replaces the old binding.
            If Session("RefreshGrid") = True Then
                grdData.DataSource = Nothing
                grdData.DataBind()
            End If

            Dim parentContact As Contact = Nothing
            Dim parentCompany As Company = Nothing
            Dim parentGroup As Group = Nothing

            ' Each parent lookup takes element 0 of the result. An empty result or an ID that is
            ' not a GUID throws, and the Catch then leaves the earlier session DataSet in place.
            If ShowType = ShowTypes.ContactChildRecords Then
                parentContact = ACTApp.Contacts.GetContactsByID(Nothing, New Guid() {New Guid(CurrentContactID)})(0)
            End If
            If ShowType = ShowTypes.CompanyChildRecords Then
                parentCompany = ACTApp.Companies.GetCompaniesByID(Nothing, New Guid() {New Guid(CurrentCompanyID)})(0)
            End If
            If ShowType = ShowTypes.GroupChildRecords Then
                parentGroup = ACTApp.Groups.GetGroupsByID(Nothing, New Guid() {New Guid(CurrentGroupID)})(0)
            End If

            ' Child rows are read for the parent fetched above. CSEChildRecords instead asks the
            ' relationship for the children of ParentID, and CustomTable reads every row of the
            ' table.
            If ShowType = ShowTypes.ContactChildRecords Then
                CEL = Table.GetRows(parentContact, Nothing)
            End If
            If ShowType = ShowTypes.CompanyChildRecords Then
                CEL = Table.GetRows(parentCompany, Nothing)
            End If
            If ShowType = ShowTypes.GroupChildRecords Then
                CEL = Table.GetRows(parentGroup, Nothing)
            End If
            If ShowType = ShowTypes.CSEChildRecords Then
                CEL = Relationship.GetChildRecords(ParentID)
            End If
            If ShowType = ShowTypes.CustomTable Then
                CEL = Table.GetRows(Nothing)
            End If
            ' In picker mode the search controls are shown. The list is filled only when a filter
            ' is stored; otherwise the grid is hidden and lblSearchEmpty is shown.
            If ShowType = ShowTypes.Contacts Then

                txtSearchText.Visible = True
                btnSearch.Visible = True
                Filter.Visible = True

                txtSearchText.Focus()

                If CStr(Session("DesignerGridFilter")) <> "" Then
                    ' Note: We cannot use the look-by string on Contact Manager here!
                    Dim cfd As ContactFieldDescriptor = Globals.ACTApp.Contacts.GetContactFieldDescriptor("TBL_CONTACT.FULLNAME", FieldNameType.Unqualified)
                    ' The stored text goes to the Like operator on the full-name field as it
                    ' stands, and the results are sorted ascending by that same field.
                    Dim crit As New Criteria(LogicalOperator.And, 0, 0, Globals.ACTApp.Lookups.GetCriteriaColumn(cfd), OperatorEnum.Like_Operator, Session("DesignerGridFilter"))
                    Dim cl As ContactLookup = Globals.ACTApp.Lookups.LookupContactsReplace(New Criteria() {crit}, True, True)
                    MEL = cl.GetContacts(New SortCriteria() {New SortCriteria(cfd, ListSortDirection.Ascending)})
                    lblSearchEmpty.Visible = False
                    grdData.Visible = True
                Else
                    lblSearchEmpty.Visible = True
                    grdData.Visible = False
                End If
            End If
            If ShowType = ShowTypes.Companies Then

                txtSearchText.Visible = True
                btnSearch.Visible = True
                Filter.Visible = True

                txtSearchText.Focus()

                ' In this mode the test is on the text box's text, while the criteria value is the
                ' session filter stored by btnSearch_Click or txtSearchText_TextChanged.
                If txtSearchText.Text.Length > 0 Then
                    ' Note: We cannot use the lookup-by string on Company Manager here!
                    Dim cfd As CompanyFieldDescriptor = Globals.ACTApp.Companies.GetCompanyFieldDescriptor("TBL_COMPANY.NAME", FieldNameType.Unqualified)
                    Dim crit As New Criteria(LogicalOperator.And, 0, 0, Globals.ACTApp.Lookups.GetCriteriaColumn(cfd), OperatorEnum.Like_Operator, Session("DesignerGridFilter"))
                    Dim cl As CompanyLookup = Globals.ACTApp.Lookups.LookupCompaniesReplace(New Criteria() {crit})
                    MEL = cl.GetCompanies(New SortCriteria() {New SortCriteria(cfd, ListSortDirection.Ascending)})
                    lblSearchEmpty.Visible = False
                    grdData.Visible = True
                Else
                    lblSearchEmpty.Visible = True
                    grdData.Visible = False
                End If
            End If
            If ShowType = ShowTypes.Groups Then
                txtSearchText.Visible = True
                btnSearch.Visible = True
                Filter.Visible = True

                txtSearchText.Focus()

                ' Same test and session value as the company branch, applied to the group name
                ' field.
                If txtSearchText.Text.Length > 0 Then
                    ' Note: We cannot use the lookup-by string on Group Manager here!
                    Dim gfd As GroupFieldDescriptor = Globals.ACTApp.Groups.GetGroupFieldDescriptor("TBL_GROUP.NAME", FieldNameType.Unqualified)
                    Dim crit As New Criteria(LogicalOperator.And, 0, 0, Globals.ACTApp.Lookups.GetCriteriaColumn(gfd), OperatorEnum.Like_Operator, Session("DesignerGridFilter"))
                    Dim gl As GroupLookup = Globals.ACTApp.Lookups.LookupGroupsReplace(New Criteria() {crit})
                    MEL = gl.GetGroups(New SortCriteria() {New SortCriteria(gfd, ListSortDirection.Ascending)})
                    lblSearchEmpty.Visible = False
                    grdData.Visible = True
                Else
                    lblSearchEmpty.Visible = True
                    grdData.Visible = False
                End If
            End If

            ' The add, delete and column buttons show only in the five sub-entity modes and stay
            ' hidden in every picker mode.
            If ShowType = ShowTypes.Companies OrElse _
               ShowType = ShowTypes.Contacts OrElse _
               ShowType = ShowTypes.Groups Then
                imgChangeColumns.Visible = False
                imgDelete.Visible = False
                imgAdd.Visible = False
            Else
                imgChangeColumns.Visible = True
                imgDelete.Visible = True
                imgAdd.Visible = True
            End If

            ' A fresh DataSet with a single table is built on each load, and the session entry
            ' below replaces the previous one.
            Dim ds As New DataSet
            Dim dt As New DataTable
            ds.Tables.Add(dt)

            If CEL IsNot Nothing Then

                Dim dc As DataColumn

                ' ID is added before any field column, which keeps it at index 0 for
                ' RefreshDataGrid and for the Cells(0) reads.
                dt.Columns.Add("ID")

                If ShowType = ShowTypes.CustomTable Then
                    ' With no columns chosen, the table gets default ones. These are stored in
                    ' Table.GridColumns and so persist on the Designer's table object.
                    If Table.GridColumns.Count = 0 Then

                        ' The default columns are added to Table.GridColumns itself, so later
                        ' loads find the list filled and skip this step.
                        SetDefaultTableFields()

                    End If

                    ' Each column takes the descriptor's Name as its name and DisplayName as its
                    ' caption, and keeps the descriptor under "FD" for the row loop. Two grid
                    ' columns whose fields share a name make Columns.Add throw, which ends the
                    ' load in the Catch.
                    For Each gc As GridColumn In Table.GridColumns
                        dc = New Data.DataColumn
                        dc.Caption = GetFieldDescriptorFromGC(gc).DisplayName
                        dc.ColumnName = GetFieldDescriptorFromGC(gc).Name
                        dc.ExtendedProperties.Add("FD", GetFieldDescriptorFromGC(gc))
                        dt.Columns.Add(dc)
                    Next

                Else
                    ' Every relationship mode takes its columns from the relationship's child grid
                    ' columns, so one relationship shows the same column set whatever its parent
                    ' type.
                    For Each gc As GridColumn In Relationship.ChildGridColumns
                        dc = New Data.DataColumn
                        dc.Caption = GetFieldDescriptorFromGC(gc).DisplayName
                        dc.ColumnName = GetFieldDescriptorFromGC(gc).Name
                        dc.ExtendedProperties.Add("FD", GetFieldDescriptorFromGC(gc))
                        dt.Columns.Add(dc)
                    Next
                End If


                Dim dr As System.Data.DataRow
                ' Each non-ID cell is read through the descriptor stored on its column, so every
                ' row has one value per grid column.
                For Each cse As CustomSubEntity In CEL
                    dr = dt.NewRow
                    dr("ID") = cse.ID

                    For Each c As Data.DataColumn In dt.Columns
                        If c.ColumnName <> "ID" Then
                            ' Each column's descriptor must be a DRARAVAN.Field, or the cast throws and
                            ' the whole load ends in the Catch below. The raw value is turned into
                            ' a string first, and FormatValue then formats it by field type.
                            dr(c) = FormatValue(CType(c.ExtendedProperties("FD"), Field), Convert.ToString(CType(c.ExtendedProperties("FD"), PropertyDescriptor).GetValue(cse)))
                        End If
                    Next

                    dt.Rows.Add(dr)

                Next

                ' The DataSet lives in session under DataSource1 and this grid's UniqueID, so the
                ' grids of one page keep their own. RefreshDataGrid binds from there for paging,
                ' sorting and the grid's own data requests.
                Session("DataSource1" & UniqueID) = ds
            ElseIf MEL IsNot Nothing Then
                ' Picker tables have fixed columns. Rows are added by position, so the values must
                ' stay in the order the columns were added.
                Select Case ShowType
                    Case ShowTypes.Contacts

                        dt.Columns.Add("ID")
                        dt.Columns.Add("Name")
                        dt.Columns.Add("Company")

                        For Each ContactItem As Contact In MEL
                            dt.Rows.Add(ContactItem.ID, ContactItem.FullName, ContactItem.Company)
                        Next

                    Case ShowTypes.Companies

                        dt.Columns.Add("ID")
                        dt.Columns.Add("Company")

                        For Each CompanyItem As Company In MEL
                            dt.Rows.Add(CompanyItem.ID, CompanyItem.Name)
                        Next

                    Case ShowTypes.Groups

                        dt.Columns.Add("ID")
                        dt.Columns.Add("Group")

                        For Each GroupItem As Group In MEL
                            dt.Rows.Add(GroupItem.ID, GroupItem.Name)
                        Next

                End Select

                ' Stored under the same per-control key as the sub-entity DataSet.
                Session("DataSource1" & UniqueID) = ds
            Else
                ' With neither list filled (for example, a picker with no filter), the entry is
                ' cleared and the next bind shows an empty grid.
                Session("DataSource1" & UniqueID) = Nothing
            End If

        Catch ex As Exception
            ' Any failure is only logged. The grid's DataSource1 entry is then not reassigned, so
            ' the grid keeps binding to the previous DataSet.
            Log.WriteToLog("Error loading Grid.  ", ex)
        End Try

    End Sub
#End Region
#End Region

    ''' <summary>
    ''' Binds the grid to this control's session DataSet and sets ID as the key. The Columns.Count
    ''' check covers a cleared entry, where there is no column to hide. Paging and sorting go
    ''' through here without querying the framework again.
    ''' </summary>
    Private Sub RefreshDataGrid()
        grdData.DataSource = Session("DataSource1" & UniqueID)
        grdData.DataBind()
        grdData.Bands(0).DataKeyField = "ID"
        If grdData.Columns.Count > 0 Then
            grdData.Columns(0).Hidden = True
        End If
    End Sub

    ''' <summary>
    ''' Reads and writes the grid's own back color; the control keeps no copy of it.
    ''' </summary>
    Public Shadows Property BackColor() As Color
        Get
            Return grdData.BackColor
        End Get
        Set(ByVal value As Color)
            grdData.BackColor = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the grid column's field as a PropertyDescriptor. LoadDataSource later casts the same
    ''' object to DRARAVAN.Field for formatting.
    ''' </summary>
    Private Function GetFieldDescriptorFromGC(ByVal gc As GridColumn) As System.ComponentModel.PropertyDescriptor
        Return gc.Field
    End Function

#Region " Set Default Fields on Custom Table "
    ''' <summary>
    ''' Adds up to five of the table's fields, in descriptor order, skipping any field whose name
    ''' contains CREATE, EDIT or PRIVATE anywhere, with case counted. Example: given ID_NAME,
    ''' CREATE_DATE, TITLE and EDIT_USER, only ID_NAME and TITLE are added.
    ''' </summary>
    Private Sub SetDefaultTableFields()

        Dim FieldCounter As Integer = 0
        'Add Default fields to the customer table
        For I As Integer = 0 To Table.FieldDescriptors.Count - 1
            Dim Reg As New System.Text.RegularExpressions.Regex("(CREATE|EDIT|PRIVATE)")

            If Reg.IsMatch(Table.FieldDescriptors(I).Name) = False Then
                Table.GridColumns.Add(New GridColumn(Table.FieldDescriptors(I)))
                FieldCounter += 1
            End If

            ' Only added fields are counted, so skipped fields do not use up the limit of five.
            If FieldCounter >= 5 Then Exit For

        Next

    End Sub
#End Region

    ''' <summary>
    ''' Returns the list LoadDataSource takes its columns from: the table's own list in CustomTable
    ''' mode, and the relationship's child list in every other mode.
    ''' </summary>
    Private Function GetGridColumns() As List(Of GridColumn)
        If ShowType = ShowTypes.CustomTable Then
            Return Table.GridColumns
        Else
            Return Relationship.ChildGridColumns
        End If
    End Function

#Region " Update Grid Column Shared Sub"
    Shared Sub UpdateColumns(ByVal col As String, ByVal width As String)

    End Sub
#End Region

#Region " Public Functions "

    ''' <summary>
    ''' This and GetRelationshipName return the HTML-encoded name, or an empty string when nothing
    ''' is set. imgChangeColumns_Click puts both into the dialog's query string.
    ''' </summary>
    Public Function GetTableName() As String
        If Not Table Is Nothing Then
            Return Web.HttpUtility.HtmlEncode(Table.Name)
        Else
            Return ""
        End If
    End Function

    Public Function GetRelationshipName() As String

        If Not Relationship Is Nothing Then
            Return Web.HttpUtility.HtmlEncode(Relationship.RelationshipName)
        Else
            Return ""
        End If

    End Function

#End Region

#Region " Delete Row "

    ''' <summary>
    ''' Creates and saves a new row linked to the grid's parent, then opens the form for it. The
    ''' contact, company and group lists are fetched only for the mode they belong to.
    ''' </summary>
    Protected Sub imgAdd_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgAdd.Click

        ' The row is created in the relationship's child table, or in the table itself when the
        ' grid lists a whole table (the same order as the delete and ShowSEF).
        Dim New_Row As CustomSubEntity = If(Relationship Is Nothing, Table, Relationship.ChildTable).CreateRow

        'creates a new row and opens a screen for the current relationship
        Dim Contact As ContactList = Nothing
        Dim Company As CompanyList = Nothing
        Dim Group As GroupList = Nothing

        If ShowType = ShowTypes.ContactChildRecords Then
            Contact = ACTApp.Contacts.GetContactsByID(Nothing, New Guid() {New Guid(CurrentContactID)})
        End If
        If ShowType = ShowTypes.CompanyChildRecords Then
            Company = ACTApp.Companies.GetCompaniesByID(Nothing, New Guid() {New Guid(CurrentCompanyID)})
        End If
        If ShowType = ShowTypes.GroupChildRecords Then
            Group = ACTApp.Groups.GetGroupsByID(Nothing, New Guid() {New Guid(CurrentGroupID)})
        End If

        If ShowType = ShowTypes.CSEChildRecords Then
            ' The parent is loaded through the parent table's manager by ParentID, taking element
            ' 0. The new row inherits the parent's contact, company and group links, and the
            ' parent's ID goes into the relationship's child field.
            Dim ParentRecord As CustomSubEntity = CType(Relationship.ParentTable, CustomTable).Manager.GetCustomEntitiesByID(Nothing, New Guid() {New Guid(ParentID)})(0)
            Contact = ParentRecord.GetContacts()
            Company = ParentRecord.GetCompanies()
            Group = ParentRecord.GetGroups()

            Relationship.ChildTableField.SetValue(New_Row, ParentRecord.ID.ToString)
        End If

        Select Case ShowType
            Case ShowTypes.ContactChildRecords
                New_Row.SetContacts(Contact)
            Case ShowTypes.CompanyChildRecords
                New_Row.SetCompanies(Company)
            Case ShowTypes.GroupChildRecords
                New_Row.SetGroups(Group)
            Case ShowTypes.CSEChildRecords
                ' Links copied from a parent record are set only when the list is not Nothing.
                If Contact IsNot Nothing Then
                    New_Row.SetContacts(Contact)
                End If
                If Company IsNot Nothing Then
                    New_Row.SetCompanies(Company)
                End If
                If Group IsNot Nothing Then
                    New_Row.SetGroups(Group)
                End If
        End Select


        ' The row is saved before the form opens, so SubEntityForm.aspx receives the ID of a
        ' stored record.
        New_Row.Update()
        ShowSEF(New_Row.ID.ToString)

    End Sub

    ''' <summary>
    ''' Collects the selected rows and hands them to DeleteRecord.aspx through session. Records is
    ''' the one list stored in DeleteRecord, so after the loop it holds every selected row that was
    ''' found.
    ''' </summary>
    Protected Sub imgDelete_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgDelete.Click
        'for all selected items
        Dim Records As New List(Of CustomSubEntity)

        For Each row As UltraGridRow In grdData.Rows
            If row.Selected = True Then

                If Not Relationship Is Nothing Then
                    ' Cells(0) is the hidden ID column. The record is loaded from the child
                    ' table's manager and skipped when it is not found.
                    Dim SubEntity As CustomSubEntity = Relationship.ChildTable.Manager.GetCustomEntitiesByID(Nothing, New Guid() {New Guid(row.Cells(0).Text)})(0)
                    If Not SubEntity Is Nothing Then
                        ' The delete itself is done by DeleteRecord.aspx, which is handed the
                        ' table and the selected records through these session entries. The
                        ' script reloads the page once the dialog closes.
                        Session("DeleteTable") = Relationship.ChildTable
                        Records.Add(SubEntity)
                        Session("DeleteRecord") = Records
                        Dim scriptString As String
                        Dim winUrl, winName As String

                        winUrl = "'../designer/DeleteRecord.aspx'"
                        winName = "'dialogHeight=100px, dialogWidth=150px, edge=Raised, center=Yes, help=No, resizable=No, scrollbars=Yes, status=No, menubar=0, location=1, toolbar=No, directories=No'"
                        scriptString = "var pop; " & _
                                   "pop=window.showModalDialog(" + winUrl + ", 'DeleteRecord', " & _
                                   winName + "); "
                        ' Every selected row registers a script under the same type and key, and
                        ' ScriptManager keeps only the first. One dialog therefore opens per
                        ' click, whatever the number of rows.
                        System.Web.UI.ScriptManager.RegisterClientScriptBlock(grdData, grdData.GetType(), "hello", "<SCRIPT>" & scriptString & " window.location.href = window.location.href; </SCRIPT>", False)
                    End If
                ElseIf Not Table Is Nothing Then
                    Dim SubEntity As CustomSubEntity = Table.Manager.GetCustomEntitiesByID(Nothing, New Guid() {New Guid(row.Cells(0).Text)})(0)
                    If Not SubEntity Is Nothing Then
                        Session("DeleteTable") = Table
                        Records.Add(SubEntity)
                        Session("DeleteRecord") = Records
                        Dim scriptString As String
                        Dim winUrl, winName As String

                        winUrl = "'../designer/DeleteRecord.aspx'"
                        winName = "'dialogHeight=100px, dialogWidth=150px, edge=Raised, center=Yes, help=No, resizable=No, scrollbars=Yes, status=No, menubar=0, location=1, toolbar=No, directories=No'"
                        scriptString = "var pop; " & _
                                   "pop=window.showModalDialog(" + winUrl + ", 'DeleteRecord', " & _
                                   winName + "); "
                        System.Web.UI.ScriptManager.RegisterClientScriptBlock(grdData, grdData.GetType(), "hello", "<SCRIPT>" & scriptString & " window.location.href = window.location.href; </SCRIPT>", False)
                    End If
                End If

            End If
        Next

        ' The reload here runs before the dialog has done its work. The script's page reload after
        ' the dialog closes is what shows the rows removed.
        LoadDataSource()
        RefreshDataGrid()

    End Sub

#End Region

#Region " Show Screen "
    ''' <summary>
    ''' Opens SubEntityForm.aspx for one record in a popup sized from its layout screen. A
    ''' whole-table grid uses the table's first screen, and a relationship grid uses the
    ''' relationship's screen. That screen name must exist in DRARAVAN.Globals.LayoutManager.
    ''' </summary>
    Private Sub ShowSEF(ByVal RecordID As String)
        Dim TableName, ScreenName As String
        If Relationship Is Nothing Then
            TableName = Table.Name
            ScreenName = Table.Screens(0).Name
        Else
            TableName = Relationship.ChildTableName
            ScreenName = Relationship.Screen.Name
        End If

        Dim LayoutScreen As DRARAVAN.Layout.Screen = DRARAVAN.Globals.LayoutManager.Screens(ScreenName)

        'open SEF
        Dim winUrl, winName, winProp As String
        Dim scriptString As String

        ' The window is named after the layout screen, with spaces turned into underscores, so
        ' window.open reuses an open window of the same name.
        winUrl = "'../designer/SubEntityForm.aspx?Table=" & TableName & "&Screen=" & ScreenName & "&Record=" & RecordID & "'"
        winName = "'height=" & LayoutScreen.ScreenSize.Height & "px, width=" & LayoutScreen.ScreenSize.Width & "px, edge=Raised, center=Yes, help=No, resizable=No, scrollbars=Yes, status=No, menubar=0, location=1, toolbar=No, directories=No'"
        winProp = "var pop; " & _
                "pop=window.open(" + winUrl + ", '" & LayoutScreen.Name.Replace(" ", "_") & "', " & _
                winName + "); "

        scriptString = "<SCRIPT>" & winProp & "</SCRIPT>"

        ' Registered under the key "hello", the same key imgDelete_Click and
        ' imgChangeColumns_Click use with the grid's type.
        System.Web.UI.ScriptManager.RegisterClientScriptBlock(grdData, grdData.GetType(), "hello", scriptString, False)

    End Sub
#End Region

    ''' <summary>
    ''' True for the three modes whose parent is a contact, company or group. False for sub-entity
    ''' parents, whole tables and pickers.
    ''' </summary>
    Private Function IsParentMainEntity() As Boolean
        If (ShowType = ShowTypes.ContactChildRecords OrElse _
            ShowType = ShowTypes.CompanyChildRecords OrElse _
            ShowType = ShowTypes.GroupChildRecords) Then
            Return True
        Else
            Return False
        End If

    End Function


    ''' <summary>
    ''' Turns the string form of a field value into display text according to the field's
    ''' ACTFieldType. Date types that fail to parse give an empty string, and other types not listed
    ''' pass through unchanged.
    ''' </summary>
    Private Function FormatValue(ByVal Field As DRARAVAN.Field, ByVal Value As String) As String

        Dim NewValue As String
        Select Case Field.ACTFieldType
            Case FieldDataType.Date, FieldDataType.Timeless_Date
                Dim DTVal As DateTime
                If DateTime.TryParse(Value, DTVal) Then
                    NewValue = DTVal.ToShortDateString
                Else
                    NewValue = ""
                End If

            Case FieldDataType.DateTime
                Dim DTVal As DateTime
                If DateTime.TryParse(Value, DTVal) Then
                    NewValue = DTVal.ToString
                Else
                    NewValue = ""
                End If
            Case FieldDataType.Time
                Dim DTVal As DateTime
                If DateTime.TryParse(Value, DTVal) Then
                    NewValue = DTVal.ToShortTimeString
                Else
                    NewValue = ""
                End If
            Case FieldDataType.Currency
                ' Empty text becomes 0. The pattern "#,##0." is padded with zeros to 6 plus
                ' PrecisionRight characters, giving one zero per decimal place. The culture's
                ' CurrencyPositivePattern (0 to 3) places the symbol and an optional space.
                ' Example: 1234.5 with PrecisionRight 2, pattern 0 and symbol $ uses "$#,##0.00"
                ' and gives "$1,234.50".
                If Value = "" Then Value = 0

                If IsNumeric(Value) Then
                    Dim nfi As System.Globalization.NumberFormatInfo = System.Globalization.NumberFormatInfo.CurrentInfo

                    If nfi.CurrencyPositivePattern = 0 Then
                        NewValue = Format(CDec(Value), nfi.CurrencySymbol & "#,##0.".PadRight(6 + Field.PrecisionRight, "0"c))
                    ElseIf nfi.CurrencyPositivePattern = 1 Then
                        NewValue = Format(CDec(Value), "#,##0.".PadRight(6 + Field.PrecisionRight, "0"c) & nfi.CurrencySymbol)
                    ElseIf nfi.CurrencyPositivePattern = 2 Then
                        NewValue = Format(CDec(Value), nfi.CurrencySymbol & " " & "#,##0.".PadRight(6 + Field.PrecisionRight, "0"c))
                    ElseIf nfi.CurrencyPositivePattern = 3 Then
                        NewValue = Format(CDec(Value), "#,##0.".PadRight(6 + Field.PrecisionRight, "0"c) & " " & nfi.CurrencySymbol)
                    End If
                Else
                    ' Text that is not numeric shows as 0.
                    NewValue = 0
                End If

            ' Decimal uses the same padded pattern without a symbol, and non-numeric text is shown
            ' as it stands.
            Case FieldDataType.Decimal
                If Value = "" Then Value = 0
                If IsNumeric(Value) Then
                    NewValue = Format(CDec(Value), "#,##0.".PadRight(6 + Field.PrecisionRight, "0"c))
                Else
                    NewValue = Value
                End If
            Case FieldDataType.Integer
                If Value = "" Then Value = 0
                ' Integer text must parse as a whole Long. Text such as 3.5 throws, which ends
                ' LoadDataSource in its Catch.
                NewValue = CStr(Long.Parse(Value))
            Case Else
                NewValue = Value
        End Select

        Return NewValue

    End Function

#Region " grdData  Row Double clicked "
    ''' <summary>
    ''' Clears the stored search, then acts by mode. Pickers put the row ID in ContactReturn,
    ''' CompanyReturn or GroupReturn and close the popup. With ReturnAction "Return", the ID goes to
    ''' CSEReturn along with the ReturnField query value. Otherwise the record opens in its form.
    ''' </summary>
    Protected Sub grdData_DblClick(ByVal sender As Object, ByVal e As Infragistics.WebUI.UltraWebGrid.ClickEventArgs) Handles grdData.DblClick

        Session("DesignerGridFilter") = "" 'To prevent filter from getting stuck

        If ShowType = ShowTypes.Contacts Then
            Session("ContactReturn") = e.Row.Cells(0).Text
            System.Web.UI.ScriptManager.RegisterClientScriptBlock(grdData, grdData.GetType(), "close", "<script>window.close();</script>", False)
        ElseIf ShowType = ShowTypes.Companies Then
            Session("CompanyReturn") = e.Row.Cells(0).Text
            System.Web.UI.ScriptManager.RegisterClientScriptBlock(grdData, grdData.GetType(), "close", "<script>window.close();</script>", False)
        ElseIf ShowType = ShowTypes.Groups Then
            Session("GroupReturn") = e.Row.Cells(0).Text
            System.Web.UI.ScriptManager.RegisterClientScriptBlock(grdData, grdData.GetType(), "close", "<script>window.close();</script>", False)
        ElseIf ReturnAction = "Return" Then
            Session("CSEReturn") = e.Row.Cells(0).Text
            Session("ReturnField") = Request.QueryString("ReturnField")
            System.Web.UI.ScriptManager.RegisterClientScriptBlock(grdData, grdData.GetType(), "close", "<script>window.close();</script>", False)
        Else
            ShowSEF(e.Row.Cells(0).Text)
        End If

    End Sub
#End Region

#Region " grdData Column Sort "
    ''' <summary>
    ''' All three grid events rebind from the session DataSet, so paging and sorting work on the
    ''' rows from the last load.
    ''' </summary>
    Protected Sub grdData_InitializeDataSource(ByVal sender As Object, ByVal e As UltraGridEventArgs) Handles grdData.InitializeDataSource
        RefreshDataGrid()
    End Sub

    Protected Sub grdData_PageIndexChanged(ByVal sender As Object, ByVal e As Infragistics.WebUI.UltraWebGrid.PageEventArgs) Handles grdData.PageIndexChanged
        RefreshDataGrid()
    End Sub

    Protected Sub grdData_SortColumn(ByVal sender As Object, ByVal e As SortColumnEventArgs) Handles grdData.SortColumn
        RefreshDataGrid()
    End Sub
#End Region


#Region " Change Columns "
    ''' <summary>
    ''' Opens ChangeColumns.aspx as a modal dialog, then submits the form named form1 when the
    ''' dialog closes. The RefreshGrid flag set here makes Page_Load on that submitted request
    ''' rebuild the DataSet with the new columns.
    ''' </summary>
    Protected Sub imgChangeColumns_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgChangeColumns.Click

        Dim winProp As String
        Dim winUrl As String
        Dim scriptString As String
        Dim winStyle As String

        winUrl = "'../designer/ChangeColumns.aspx?TableName=" & GetTableName() & "&RelationshipName=" & GetRelationshipName() & "'"
        winStyle = "'dialogHeight:" & 250 & "px, dialogWidth:" & 400 & "px, edge=Raised, center=Yes, help=No, resizable=No, scrollbars=Yes, status=No, menubar=0, location=1, toolbar=No, directories=No'"
        winProp = "var pop; " & _
                     "pop=window.showModalDialog(" & winUrl & ", 'ChangeColumns', " & _
                     winStyle & "); document.form1.submit(); "

        Session("RefreshGrid") = True
        scriptString = "<SCRIPT>" & winProp & "</SCRIPT>"
        System.Web.UI.ScriptManager.RegisterClientScriptBlock(grdData, grdData.GetType(), "hello", scriptString, False)

    End Sub

#End Region

#Region " Search "
    ''' <summary>
    ''' Stores the typed text as the filter, then reloads and rebinds in the same request so the
    ''' results show at once.
    ''' </summary>
    Protected Sub btnSearch_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles btnSearch.Click
        Session("DesignerGridFilter") = txtSearchText.Text
        LoadDataSource()
        RefreshDataGrid()
    End Sub
    ''' <summary>
    ''' Keeps the session filter in step with the box on any postback; change events run before the
    ''' button's click event.
    ''' </summary>
    Protected Sub txtSearchText_TextChanged(sender As Object, e As EventArgs) Handles txtSearchText.TextChanged
        Session("DesignerGridFilter") = txtSearchText.Text
    End Sub
#End Region

#Region " Private Classes "


    ''' <summary>
    ''' Descriptor named ID that reads the ID of a sub-entity, contact, company or group, and gives
    ''' an empty string for any other object. It is read-only: SetValue and ResetValue do nothing,
    ''' and ShouldSerializeValue has no Return, so it gives False.
    ''' </summary>
    Public Class IDField
        Inherits PropertyDescriptor

        Public Sub New()
            MyBase.New("ID", Nothing)
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(String)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            If TypeOf component Is CustomSubEntity Then
                Return CType(component, CustomSubEntity).ID
            ElseIf TypeOf component Is Contact Then
                Return CType(component, Contact).ID
            ElseIf TypeOf component Is Company Then
                Return CType(component, Company).ID
            ElseIf TypeOf component Is Group Then
                Return CType(component, Group).ID
            Else
                Return ""
            End If
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(String)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
        End Function

    End Class

    ''' <summary>
    ''' Wraps a DRARAVAN.Field under the field's own name. Display name, types, read-only state and
    ''' writes are passed through to the field. GetValue gives the full date-time text, or an empty
    ''' string when the value does not parse.
    ''' </summary>
    Private Class DateTimeFD
        Inherits PropertyDescriptor

        Dim Field As DRARAVAN.Field

        Public Sub New(ByVal Field As DRARAVAN.Field)
            MyBase.New(Field.Name, Nothing)
            Me.Field = Field
        End Sub

        ''' <summary>
        ''' Without a Return statement this gives False, the Boolean default; the same holds in the
        ''' other descriptors.
        ''' </summary>
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return Field.ComponentType
            End Get
        End Property

        Public Overrides ReadOnly Property DisplayName() As String
            Get
                Return Field.DisplayName
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Dim Value As String = CStr(Field.GetValue(component))
            Dim DTValue As DateTime

            If DateTime.TryParse(Value, DTValue) Then
                Return DTValue.ToString
            Else
                Return ""
            End If

        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return Field.IsReadOnly
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return Field.PropertyType
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            Field.SetValue(component, value)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
        End Function

    End Class

    ''' <summary>
    ''' Same wrapper as DateTimeFD, except that GetValue gives the short date form.
    ''' </summary>
    Private Class DateFD
        Inherits PropertyDescriptor

        Dim Field As DRARAVAN.Field

        Public Sub New(ByVal Field As DRARAVAN.Field)
            MyBase.New(Field.Name, Nothing)
            Me.Field = Field
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return Field.ComponentType
            End Get
        End Property

        Public Overrides ReadOnly Property DisplayName() As String
            Get
                Return Field.DisplayName
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Dim Value As String = CStr(Field.GetValue(component))
            Dim DTValue As DateTime

            If DateTime.TryParse(Value, DTValue) Then
                Return CStr(DTValue.ToShortDateString)
            Else
                Return ""
            End If

        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return Field.IsReadOnly
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return Field.PropertyType
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            Field.SetValue(component, value)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
        End Function

    End Class


    ''' <summary>
    ''' Same wrapper, with GetValue following FormatValue's currency branch: empty becomes 0, and
    ''' numeric text gets the culture's symbol and PrecisionRight decimal places.
    ''' </summary>
    Private Class CurrencyFD
        Inherits PropertyDescriptor

        Dim Field As DRARAVAN.Field

        Public Sub New(ByVal Field As DRARAVAN.Field)
            MyBase.New(Field.Name, Nothing)
            Me.Field = Field
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return Field.ComponentType
            End Get
        End Property

        Public Overrides ReadOnly Property DisplayName() As String
            Get
                Return Field.DisplayName
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Dim Value As String = CStr(Field.GetValue(component))
            If Value = "" Then Value = 0
            If IsNumeric(Value) Then
                Dim nfi As System.Globalization.NumberFormatInfo = System.Globalization.NumberFormatInfo.CurrentInfo
                If nfi.CurrencyPositivePattern = 0 Then
                    Return Format(CDec(Value), nfi.CurrencySymbol & "#,##0.".PadRight(6 + Field.PrecisionRight, "0"c))
                ElseIf nfi.CurrencyPositivePattern = 1 Then
                    Return Format(CDec(Value), "#,##0.".PadRight(6 + Field.PrecisionRight, "0"c) & nfi.CurrencySymbol)
                ElseIf nfi.CurrencyPositivePattern = 2 Then
                    Return Format(CDec(Value), nfi.CurrencySymbol & " " & "#,##0.".PadRight(6 + Field.PrecisionRight, "0"c))
                ElseIf nfi.CurrencyPositivePattern = 3 Then
                    Return Format(CDec(Value), "#,##0.".PadRight(6 + Field.PrecisionRight, "0"c) & " " & nfi.CurrencySymbol)
                End If
            End If

            ' Reached for non-numeric text. The result is the Integer 0, not a string.
            Return 0

        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return Field.IsReadOnly
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return Field.PropertyType
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            Field.SetValue(component, value)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
        End Function

    End Class


#End Region

End Class
