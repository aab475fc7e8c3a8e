''' <summary>
''' Presents ACT! companies as a data component. It names and describes the component, supplies the
''' company fields and the default list and graph columns, and loads every company from the ACT!
''' database when no component list has been set. Filter criteria combine a date range on the chosen
''' date field with the selected record managers. Right-click actions delete the selected companies
''' or, when the ACT! user interface is available, open them there. Both actions read the Company
''' stored in each selected list item's Tag, and every path relies on the application and UI objects
''' held in Globals.
''' </summary>
Public Class CompanyInfo
    Inherits ACTEntityComponent

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Company"
        End Get
    End Property
    Public Overrides ReadOnly Property Description() As String
        Get
            Return "Selecting Company allows users to retrieve a list of created companies in the ACT! database."
        End Get
    End Property
    Public Overrides ReadOnly Property DisplayGroup() As String
        Get
            Return "Company"
        End Get
    End Property

    Public Overrides ReadOnly Property ComponentType() As WelvoVia.ACTPanels.Globals.ComponentTypes
        Get
            Return Globals.ComponentTypes.Company
        End Get
    End Property

    Public Overrides ReadOnly Property IsAllowed() As Boolean
        Get
            ' Both an allowed version and a live ACT! application object are required, because
            ' members below dereference Globals.ACTApp without checking it.
            Return Globals.IsVersionAllowed AndAlso Not Globals.ACTApp Is Nothing
        End Get
    End Property

    Protected Overrides ReadOnly Property DefaultDateTo() As String
        Get
            Return "Today"
        End Get
    End Property


    Public Overrides ReadOnly Property PropertiesForm() As System.Windows.Forms.Form
        Get
            Return Nothing
        End Get
    End Property

    Public Overrides ReadOnly Property fdRecordManager() As IField
        Get
            ' The record manager is the company's manager user name, which is the same field used
            ' by the user filter and the default graph category.
            Return ACTComponentController.GetField(Globals.ComponentTypes.Company, ACTComponentController.FieldNameType.Name, "TBL_COMPANY.MANAGERUSERNAME")
        End Get
    End Property

    Public Overrides ReadOnly Property Fields() As System.Collections.ICollection
        Get
            ' A fresh list is built on each call, so callers can change it without altering the
            ' controller's company field set.
            Dim tAl As New ArrayList
            tAl.AddRange(ACTComponentController.GetCompanyFields)
            Return tAl
        End Get
    End Property

    Public Overrides ReadOnly Property DefaultFields() As System.Collections.ICollection
        Get
            Dim al As New ArrayList
            ' The default list shows name, manager and category, each column 100 wide.
            al.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Company, ACTComponentController.FieldNameType.Name, "TBL_COMPANY.NAME"), 100))
            al.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Company, ACTComponentController.FieldNameType.Name, "TBL_COMPANY.MANAGERUSERNAME"), 100))
            al.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Company, ACTComponentController.FieldNameType.Name, "TBL_COMPANY.CATEGORY"), 100))
            Return al
        End Get
    End Property


    Public Overrides ReadOnly Property DefaultGraphCategoryField() As IField
        Get
            Return ACTComponentController.GetField(Globals.ComponentTypes.Company, ACTComponentController.FieldNameType.Name, "TBL_COMPANY.MANAGERUSERNAME")
        End Get
    End Property

    Public Overrides ReadOnly Property DefaultGraphGroupField() As IField
        Get
            Return MyBase.DefaultGraphGroupField
        End Get
    End Property

    Protected Overrides Sub InnerSerialize(ByRef xw As System.Xml.XmlWriter)
        MyBase.InnerSerialize(xw)

    End Sub

    Protected Overrides Sub InnerDeserialize(ByVal reader As System.Xml.XmlReader)
        MyBase.InnerDeserialize(reader)
    End Sub


    Public Overrides ReadOnly Property DateField() As ACTField
        Get
            ' With no date field chosen, the company edit date is used. A new ACTField is built on
            ' every call rather than cached.
            If _DateField Is Nothing Then
                Return New ACTField(Globals.ACTApp.Companies.GetFieldDescriptor("TBL_COMPANY.EDITDATE", True), Globals.ComponentTypes.Company)
            Else
                Return Me._DateField
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property Group() As Act.Framework.Groups.Group
        Get
            ' A non-empty GroupID must parse as a GUID, or the Guid constructor throws. The first
            ' group returned for that ID is used.
            If Me.GroupID <> "" Then
                Return Globals.ACTApp.Groups.GetGroupsByID(Nothing, New Guid() {New Guid(Me.GroupID)})(0)
            Else
                Return Globals.GetAllContactsGroup()
            End If
        End Get
    End Property

    Public NotOverridable Overrides ReadOnly Property FilterCriteria() As Act.Framework.IFilterCriteria()
        Get
            ' The list is rebuilt from scratch on each read, so it always reflects the current
            ' date range, date field and user names.
            Me._FilterCriteria = New ArrayList

            ' DateFrom and DateTo must be text that CDate can convert. The range applies to
            ' whichever field DateField resolves to.
            Dim datecrit As New Act.Framework.DateFilterCriteria(Me.DateField.FieldDescriptor, CDate(Me.DateFrom), CDate(Me.DateTo))
            ' Results are limited to companies whose manager user name is one of UserNames.
            Dim usercrit As New Act.Framework.InFilterCriteria(Globals.ACTApp.Companies.GetFieldDescriptor("TBL_COMPANY.MANAGERUSERNAME", True), Me.UserNames)

            Me._FilterCriteria.Add(datecrit)
            Me._FilterCriteria.Add(usercrit)

            Return Me._FilterCriteria.ToArray(GetType(Act.Framework.IFilterCriteria))
        End Get
    End Property


    Public Overrides Property Components() As System.Collections.ICollection
        Get
            ' A list already assigned through the setter is returned as is, with no fetch. The
            ' fetched list below is not stored, so each read without an assigned list queries ACT!
            ' again.
            If Not MyBase.Components Is Nothing Then
                Return MyBase.Components
            End If

            onRetrieveDataBegin(Me, New System.EventArgs())

            Dim comps As Act.Framework.Companies.CompanyList = Nothing

            Try
                comps = Globals.ACTApp.Companies.GetCompanies(Nothing)
            Catch ex As SqlClient.SqlException
                ' Timeouts are shown to the user, while other SQL errors are only logged. In both
                ' cases comps stays Nothing and the complete event still fires, so the caller
                ' receives Nothing.
                If LCase(ex.Message).IndexOf("timeout") = -1 Then
                    Logging.WriteToLog("Could not get companies - " & ex.ToString, Logging.DiagnosticLevel.Errors)
                Else
                    Globals.ShowTimeoutError(ex, "CompanyInfo")
                End If
            End Try

            onRetrieveDataComplete(Me, New System.EventArgs())

            Return comps
        End Get
        Set(ByVal value As System.Collections.ICollection)
            MyBase.Components = value
        End Set
    End Property


    Public Overrides Sub DoubleClickAction(ByVal Note As Object)
        If (Not Globals.ACTUI Is Nothing) Then
        End If
    End Sub

    Public Overrides ReadOnly Property RightClickActions(ByVal SampleData As System.Collections.ICollection) As System.Collections.Generic.List(Of RightClickAction)
        Get
            Dim al As New List(Of WelvoVia.RightClickAction)

            ' Delete is always offered. Go To is offered only when the ACT! UI is present, since
            ' that action drives the UI.
            al.Add(New WelvoVia.RightClickAction("Delete Company", AddressOf DeleteCompany))
            If (Not Globals.ACTUI Is Nothing) Then
                al.Add(New WelvoVia.RightClickAction("Go To Company", AddressOf GoToCompany))
            End If

            Return al
        End Get
    End Property

    Private Sub DeleteCompany(ByVal sender As Object, ByVal e As RightClickAction.RightClickActionEventArgs)

        If e.SelectedObjects.Count > 0 Then
            ' Nothing is deleted unless the user answers Yes.
            If MsgBox("Warning: This will delete all selected companies.  Are you sure that you want to continue?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Dim f As New LoadingProgress
                f.Show()

                For Each item As System.Windows.Forms.ListViewItem In e.SelectedObjects
                    ' Items without a Tag are skipped. A failed delete is logged and the loop
                    ' moves on to the next company.
                    If Not item.Tag Is Nothing Then
                        Try
                            Globals.ACTApp.Companies.DeleteCompany(DirectCast(item.Tag, Act.Framework.Companies.Company))
                        Catch ex As Exception
                            Logging.WriteToLog("Could not get company - " & ex.ToString, Logging.DiagnosticLevel.Errors)
                        End Try
                    End If
                Next

                f.Close()
            End If
        End If

    End Sub

    Private Sub GoToCompany(ByVal sender As Object, ByVal e As RightClickAction.RightClickActionEventArgs)
        If e.SelectedObjects.Count > 0 Then
            ' The IDs of the selected companies are collected and those companies are reloaded
            ' from ACT! by ID.
            Dim items As New ArrayList
            For Each item As System.Windows.Forms.ListViewItem In e.SelectedObjects
                If Not item.Tag Is Nothing Then
                    items.Add(DirectCast(item.Tag, Act.Framework.Companies.Company).ID)
                End If
            Next
            Dim companies As Act.Framework.Companies.CompanyList = Globals.ACTApp.Companies.GetCompaniesByID(Nothing, items.ToArray(GetType(Guid)))
            ' Several companies become the current company list, shown in list view. Exactly one
            ' company is opened in detail view.
            If items.Count = 0 Then
                Exit Sub
            ElseIf items.Count > 1 Then
                Globals.ACTUI.ApplicationState.CurrentCompanyList = companies
                Globals.ACTUI.UICompanyManager.ShowListView()
            Else
                Globals.ACTUI.UICompanyManager.ShowCompany(companies(0))
                Globals.ACTUI.UICompanyManager.ShowDetailView()
            End If
        End If
    End Sub

    Public Overrides ReadOnly Property IsDepricated() As Boolean
        Get
            Return False
        End Get
    End Property
End Class
