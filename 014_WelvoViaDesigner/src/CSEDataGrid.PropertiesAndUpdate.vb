' Holds the grid control's public settings and the UpdateGrid routine that refills it. The
' ShowType, CustomTable and Relationship setters switch toolbar and menu items on or off, and
' PrimaryTable picks the table that matches the current ShowType. UpdateGrid copies cell border
' styling from the host's history grid and applies permission checks. It clears cached field data,
' then either delegates to UpdateGridForPrimarySubEntities or builds, binds, lays out and filters
' a sub-entity list. Because UpdateGrid and the Relationship setter read ShowType, MetadataManager
' and Relationship/CustomTable, those should be set before UpdateGrid is called.
Imports Act.Framework
Imports Act.Framework.Features
Imports Act.Framework.CustomEntities
Imports Act.Framework.MutableEntities
Imports Act.Shared.Collections
Imports Act.Shared.ComponentModel
Imports Act.Shared.Windows.Forms
Imports Act.Framework.Interfaces
Imports System.ComponentModel
Imports System.Threading
Imports System.Xml.Serialization

Imports Excel = Microsoft.Office.Interop.Excel
Imports Infragistics.Win.Misc
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Shared
Imports Act.UI.PickList
Imports Act.UI.Contacts.Views
Imports Infragistics.Win
Imports Act.UI
Imports WelvoVia.Designer.Layout
Imports fieldOption = Act.Shared.fieldOption

Partial Public Class CSEDataGrid
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Backing store for SearchString, whose setter re-sorts the grid when it receives non-empty
    ''' text.
    ''' </summary>
    Private _SearchString As String = ""
    Private SearchStringResetTime As Integer = 0
    ''' <summary>
    ''' Created together with the control, with ResetSearchString as its thread entry point.
    ''' </summary>
    Private tResetSearchString As New Thread(AddressOf ResetSearchString)

    ''' <summary>
    ''' Plain pass-through, and it may be Nothing. UpdateGrid and ShowDeleteButton both test it for
    ''' Nothing before using it.
    ''' </summary>
    Public Property MetadataManager() As MetaDataManager
        Get
            Return _MetadataManager
        End Get
        Set(ByVal value As MetaDataManager)
            _MetadataManager = value
        End Set
    End Property

    ''' <summary>
    ''' Kept out of XML serialization of the control, because the grid is a live UI object and not a
    ''' setting.
    ''' </summary>
    <XmlIgnore()> _
    Friend Property Datagrid() As Infragistics.Win.UltraWinGrid.UltraGrid
        Get
            Return Me._DataGrid
        End Get
        Set(ByVal value As Infragistics.Win.UltraWinGrid.UltraGrid)
            Me._DataGrid = value
        End Set
    End Property


    ''' <summary>
    ''' Returns the same instance as Datagrid, so outside callers can read the grid but only code in
    ''' this assembly can replace it.
    ''' </summary>
    Public ReadOnly Property Grid() As Infragistics.Win.UltraWinGrid.UltraGrid
        Get
            Return Datagrid
        End Get
    End Property


    ''' <summary>
    ''' Items that depend on Word, Excel or Outlook are hidden when that application is not
    ''' installed.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ToolStripContainer1.Height = 24

        If Not Globals.OfficeIsInstalled(Globals.MSApplications.Word) Then
            mnuWriteSeparator.Visible = False
            mnuWrite.Visible = False
            btnMergeToWord.Visible = False
        End If
        If Not Globals.OfficeIsInstalled(Globals.MSApplications.Excel) Then
            btnExportToExcel.Visible = False
        End If
        If Not Globals.OfficeIsInstalled(Globals.MSApplications.Outlook) Then
            btnSendMail.Visible = False
        End If

        ' Send mail and merge start disabled. UpdateGrid enables them only once at least one row
        ' is selected.
        btnSendMail.Enabled = False
        btnMergeToWord.Enabled = False
    End Sub

#Region " Properties "
    Private Property SearchString() As String
        Get
            Return _SearchString
        End Get
        Set(ByVal Value As String)
            ' Non-empty text asks band 0 to re-sort by its first sorted column, so a search-aware
            ' sort can take the new text into account. Empty text clears the field again on the UI
            ' thread.
            _SearchString = Value
            Try
                If Value.Length > 0 Then
                    Dim sortedColumn As UltraGridColumn = Datagrid.DisplayLayout.Bands(0).SortedColumns(0)
                    ' Invoke runs the re-sort on the control's UI thread, so this setter can be
                    ' reached from another thread. Any exception, including one from a Nothing
                    ' value, is caught and logged below.
                    Invoke(Sub() sortedColumn.Band.SortedColumns.RefreshSort(False))

                Else
                    Invoke(Sub() _SearchString = "")
                End If
            Catch ex As Exception
                Log.WriteToLog("There was an error resetting the search string.", ex, Log.DiagnosticLevel.ErrorLog)
            End Try
        End Set
    End Property

    <Browsable(False), _
    Category("WelvoVia Designer")> _
    Public Property ShowType() As ShowTypes
        Get
            Return _ShowType
        End Get
        Set(ByVal Value As ShowTypes)
            _ShowType = Value

            ' Column selection is enabled for exactly the four show types for which PrimaryTable
            ' can resolve a custom table.
            If ShowType = ShowTypes.ChildRecords OrElse ShowType = ShowTypes.ParentRecords OrElse ShowType = ShowTypes.ResultSet OrElse ShowType = ShowTypes.CustomTable Then
                btnSelectColumns.Enabled = True
            Else
                btnSelectColumns.Enabled = False
            End If
        End Set
    End Property

    Public Property CustomEntityList As CustomEntityList(Of CustomSubEntity)
        Get
            Return _CustomEntityList
        End Get
        Set(ByVal Value As CustomEntityList(Of CustomSubEntity))
            _CustomEntityList = Value
        End Set
    End Property


    Public Property CustomTable As CustomTable
        Get
            Return _CustomTable
        End Get
        Set(ByVal value As CustomTable)
            _CustomTable = value
            ' The setter only ever switches Go To items on, never off. An item made visible by an
            ' earlier table, or by the Relationship setter, therefore stays visible.
            If CustomTable IsNot Nothing Then
                If value.AllowedLinkToContact Then
                    mnuGoToContact.Visible = True
                End If
                If value.AllowedLinkToCompany Then
                    mnuGoToCompany.Visible = True
                End If
                If value.AllowedLinkToGroup Then
                    mnuGoToGroup.Visible = True
                End If
                If value.AllowedLinkToOpportunity Then
                    mnuGoToOpportunity.Visible = True
                End If
            End If
        End Set
    End Property

    Public Overridable Property Relationship() As Relationship
        Get
            Return _Relationship
        End Get
        Set(ByVal Value As Relationship)
            ' if the relationship is nothing, the relationship has probably just been deleted.  We will already 
            ' have been updated, so just return
            _Relationship = Value
            If Relationship Is Nothing Then
                Return
            End If

            Dim FieldsList As List(Of Field
                ) = Nothing
            If ShowType = ShowTypes.ChildRecords Then
                If Not Relationship.ChildTable Is Nothing Then FieldsList = Relationship.ChildTable.FieldDescriptors
            ElseIf ShowType = ShowTypes.ParentRecords Then
                If Not Relationship.ParentTable Is Nothing Then FieldsList = Relationship.ParentTable.FieldDescriptors
            End If

            ' The Add tooltip names the child table. For example, a child table displayed as
            ' "Invoices" gives "Add Invoices".
            If Not Relationship.ChildTable Is Nothing Then btnAdd.ToolTipText = "Add " & Relationship.ChildTable.DisplayName

            ' PrimaryTable depends on ShowType, so ShowType must already be set when Relationship
            ' is assigned. Otherwise the links of the wrong table, or of none, are shown.
            If PrimaryTable IsNot Nothing Then
                If PrimaryTable.AllowedLinkToContact Then
                    mnuGoToContact.Visible = True
                End If
                If PrimaryTable.AllowedLinkToCompany Then
                    mnuGoToCompany.Visible = True
                End If
                If PrimaryTable.AllowedLinkToGroup Then
                    mnuGoToGroup.Visible = True
                End If
                If PrimaryTable.AllowedLinkToOpportunity Then
                    mnuGoToOpportunity.Visible = True
                End If
            End If
        End Set
    End Property

    Public Property ParentRecord As MutableEntity
        Get
            Return _ParentRecord
        End Get
        Set(ByVal Value As MutableEntity)
            _ParentRecord = Value
        End Set
    End Property

    Public Property ChildRecord As MutableEntity
        Get
            Return _ChildRecord
        End Get
        Set(ByVal Value As MutableEntity)
            _ChildRecord = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing when no relationship is set.
    ''' </summary>
    Private ReadOnly Property ChildTable() As WelvoVia.Designer.CustomTable
        Get
            If Not Relationship Is Nothing Then
                Return Relationship.ChildTable
            End If

            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Returns an empty string rather than Nothing when no relationship is set.
    ''' </summary>
    Public ReadOnly Property ParentTableName() As String
        Get
            If Not Relationship Is Nothing Then
                Return Relationship.ParentTableName
            End If

            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Returns the child table, the parent table, or CustomTable, depending on ShowType. Contacts,
    ''' Companies, Groups, Activities and Opportunities give Nothing, as does ParentRecords with no
    ''' relationship.
    ''' </summary>
    Public ReadOnly Property PrimaryTable() As CustomTable
        Get
            If ShowType = ShowTypes.ChildRecords Then
                Return ChildTable
            ElseIf ShowType = ShowTypes.ParentRecords Then
                If Not Relationship Is Nothing Then
                    Return Relationship.ParentTable
                End If
            ElseIf ShowType = ShowTypes.ResultSet OrElse ShowType = ShowTypes.CustomTable Then
                Return CustomTable
            End If
            Return Nothing
        End Get
    End Property

    Private ReadOnly Property Screen() As WelvoVia.Designer.Layout.Screen
        Get
            If Not Relationship Is Nothing Then
                Return Relationship.Screen
            Else
                Return Nothing
            End If
        End Get
    End Property


    ''' <summary>
    ''' Has no backing field; the button's own Visible flag is the stored state.
    ''' </summary>
    <Category("_Grid Options")> _
    Public Property ShowAddButton() As Boolean
        Get
            Return btnAdd.Visible
        End Get
        Set(ByVal Value As Boolean)
            btnAdd.Visible = Value
        End Set
    End Property


    <Category("_Grid Options")> _
    Public Property ShowDeleteButton() As Boolean
        Get
            Return btnDelete.Visible
        End Get
        Set(ByVal Value As Boolean)
            btnDelete.Visible = Value
            ' Showing the button does not grant deletion. Without delete rights it stays visible
            ' but disabled, and nothing here enables it again.
            If (MetadataManager IsNot Nothing) AndAlso MetadataManager.UserCanDelete = False Then
                btnDelete.Enabled = False
            End If
        End Set
    End Property


    Public Sub UpdateGrid()
        ' Without a grid there is nothing to bind or style, so the whole refresh is skipped.
        If Datagrid Is Nothing Then Return

        ' Searches the host UI recursively for "historyCtrl" and, inside it, "theGrid", then reads
        ' styles.normal.border through late binding. A style of 1 gives solid cell borders in that
        ' grid's border color; any other value turns cell borders off. Failures are ignored, so
        ' this styling is best-effort.
        If MetadataManager IsNot Nothing AndAlso MetadataManager.ActUI IsNot Nothing Then
            Try
                Dim gridControls() As Windows.Forms.Control = MetadataManager.ActUI.Controls.Find("historyCtrl", True)
                If gridControls.Length > 0 Then
                    gridControls = gridControls(0).Controls.Find("theGrid", True)
                    If gridControls.Length > 0 Then
                        If CObj(gridControls(0)).styles.normal.border.style = 1 Then
                            Datagrid.DisplayLayout.Override.CellAppearance.BorderColor = CObj(gridControls(0)).styles.normal.border.color
                            Datagrid.DisplayLayout.Override.BorderStyleCell = UIElementBorderStyle.Solid
                        Else
                            Datagrid.DisplayLayout.Override.BorderStyleCell = UIElementBorderStyle.None
                        End If
                    End If
                End If
            Catch ex As Exception

            End Try
        End If

        If MetadataManager IsNot Nothing AndAlso MetadataManager.ActFwk IsNot Nothing AndAlso MetadataManager.ActFwk.IsLoggedOn Then
            ' These checks only ever disable buttons, so rights that change during a session do
            ' not re-enable them here.
            If Not MetadataManager.ActFwk.CurrentUser.Role.CanI(MetadataManager.ActFwk.CurrentUser, Features.FeatureManager.DataExchange_ExportToExcel_ListViewsOnly) Then
                btnExportToExcel.Enabled = False
            End If

            If MetadataManager.UserCanDelete = False Then
                btnDelete.Enabled = False
            End If

        End If

        If MetadataManager IsNot Nothing Then
            ' Clears cached data on every field of every custom table, so the binding below reads
            ' current values rather than values cached by an earlier refresh.
            For Each table As CustomTable In MetadataManager.CTM.CustomTables
                For Each f As Field In table.FieldDescriptors
                    f.ClearCachedData()
                Next
            Next
        End If

        ' Contacts, Companies and Groups need no rebinding in this branch. They go straight to the
        ' selection and footer updates at the end.
        If ShowType = ShowTypes.Contacts OrElse ShowType = ShowTypes.Companies OrElse ShowType = ShowTypes.Groups Then

        ElseIf ShowType = ShowTypes.Activities OrElse ShowType = ShowTypes.Opportunities Then
            UpdateGridForPrimarySubEntities()
        Else
            ' Get the information we need to populate the grid.
            Dim subentities As CustomEntityList(Of CustomSubEntity) = Nothing

            Try
                ' Fills subentities by reference. If it throws, the error is logged, subentities
                ' stays Nothing, and the grid is simply unbound below.
                RetrieveSubEntityList(subentities)

            Catch ex As Exception
                Log.WriteToLog("There was an error retrieving the subentitylist", Log.DiagnosticLevel.ErrorLog, False)

            End Try

            If Not subentities Is Nothing Then
                'Version 2.7, 2.8a, 3.1
                'Parent table remains hard-coded as Opportunity
                'Assign ParentTable from relationship information retrieved from database.
                Dim HasAContact As Boolean
                Dim HasACompany As Boolean
                Dim HasAGroup As Boolean

                ' Me.Columns is refilled first. Each column's field is then added to the list's
                ' descriptors, and the flags record whether a contact, company or group link
                ' column is already present.
                GetListOfColumnsToDisplay(Me.Columns)
                For Each c As GridColumn In Columns
                    If Not c.Field Is Nothing Then
                        subentities.FieldDescriptors.Add(c.Field)
                        If c.Field.FieldDescriptor.GetType Is GetType(Act.Framework.CustomEntities.CustomEntityContactFieldDescriptor) Then
                            HasAContact = True
                        ElseIf c.Field.FieldDescriptor.GetType Is GetType(Act.Framework.CustomEntities.CustomEntityCompanyFieldDescriptor) Then
                            HasACompany = True
                        ElseIf c.Field.FieldDescriptor.GetType Is GetType(Act.Framework.CustomEntities.CustomEntityGroupFieldDescriptor) Then
                            HasAGroup = True
                        End If
                    End If
                Next c

                ' For parent-record and custom-table views with a relationship, each link field
                ' the parent table allows is added only when no column already shows it. For
                ' example, if AllowedLinkToContact is True and HasAContact is False, the parent
                ' table's "Contact" field is added. If a contact column exists, nothing is added,
                ' which avoids a duplicate.
                If (ShowType = ShowTypes.ParentRecords OrElse ShowType = ShowTypes.CustomTable) AndAlso Not Me.Relationship Is Nothing Then
                    If Not DirectCast(Me.Relationship.ParentTable, CustomTable).AllowedLinkToContact OrElse HasAContact Then
                    Else
                        Dim contactCol As GridColumn = New GridColumn(Me.Relationship.ParentTable.FieldDescriptor("Contact"))
                        subentities.FieldDescriptors.Add(contactCol.Field)
                    End If
                    If Not DirectCast(Me.Relationship.ParentTable, CustomTable).AllowedLinkToCompany OrElse HasACompany Then
                    Else
                        Dim companyCol As GridColumn = New GridColumn(Me.Relationship.ParentTable.FieldDescriptor("Company"))
                        subentities.FieldDescriptors.Add(companyCol.Field)
                    End If
                    If Not DirectCast(Me.Relationship.ParentTable, CustomTable).AllowedLinkToGroup OrElse HasAGroup Then
                    Else
                        Dim groupCol As GridColumn = New GridColumn(Me.Relationship.ParentTable.FieldDescriptor("Group"))
                        subentities.FieldDescriptors.Add(groupCol.Field)
                    End If
                End If
                Try
                    ' Unbinding before rebinding resets the grid. Any exception raised here is
                    ' swallowed, whether or not its stack trace mentions ClearSelectedRows.
                    lblFooterText.Text = ""
                    Datagrid.DataSource = Nothing
                Catch ex As Exception
                    If ex.StackTrace.Contains("ClearSelectedRows") Then
                        'Eat it
                    Else
                    End If
                End Try
                Try
                    Datagrid.DataSource = subentities
                    Datagrid.DataBind()

                Catch ex As Exception
                    ' Only errors whose stack trace mentions Set_ListManager are ignored; all
                    ' other binding errors are logged.
                    If ex.StackTrace.Contains("Set_ListManager") Then
                        'eat it--this error seems to occur occassionally but be handleable
                    Else
                        Log.WriteToLog("There was an error setting datasource.", ex, Log.DiagnosticLevel.ErrorLog)
                    End If
                End Try

                ' Writes the backing field directly. The CustomEntityList setter does nothing
                ' more, so the result is the same.
                _CustomEntityList = subentities

                ' Create the columns in the grid
                CreateColumnsInGrid(Me.Columns)

                ' Columns are created after binding, and filters only after that, so both act on
                ' the newly bound bands.
                SetGridFilters()
            Else
                Try
                    ' When no list could be retrieved, the grid is cleared instead of keeping
                    ' stale rows. Errors from unbinding are ignored.
                    Datagrid.DataSource = Nothing
                Catch ex As Exception

                End Try
            End If
        End If


        Try
            ' Mail and Word merge act on the selected rows, so they are enabled only when at least
            ' one row is selected.
            If Datagrid.Selected.Rows.Count = 0 Then
                btnMergeToWord.Enabled = False
                btnSendMail.Enabled = False
            Else
                btnMergeToWord.Enabled = True
                btnSendMail.Enabled = True
            End If

        Catch EX As Exception

        End Try
        ' The footer is refreshed for every show type, including the branches that did not rebind.
        SetFooterText()


    End Sub

#End Region

End Class
