Imports System.Data.SqlClient
Imports Act.Framework
Imports Act.Framework.CustomEntities
Imports Act.Framework.Groups
Imports Act.Framework.Users
Imports Act.UI

''' <summary>
''' The plug-in's globals: the ACT! session the panels read, the component numbers written to saved
''' dashboards and the helpers the components share. The dashboard's own globals (editions, dates,
''' paths, Args) are reached through this class too.
''' </summary>
Public Class Globals
    Inherits WelvoVia.Globals

    ''' <summary>
    ''' Saved dashboards hold these numbers (ACTComponent Type, ACTFieldDescriptor ComponentType), so
    ''' they must not change. 0 means "not set".
    ''' </summary>
    Public Enum ComponentTypes
        Activity = 1
        Company = 2
        CompanyQuery = 3
        Contact = 4
        ContactDetails = 5
        ContactQuery = 6
        CustomSubEntity = 7
        Customer = 8
        Distributor = 9
        Group = 10
        GroupQuery = 11
        History = 12
        Note = 13
        Opportunity = 14
        Partner = 15
        Product = 16
        Somim008 = 17
        Sync = 18
        UpdateDBDates = 19
        User = 20
        ACTCalendar = 21
    End Enum

    ''' <summary>
    ''' The record kinds a custom sub-entity can hang under, as the bits of its descriptor's
    ''' ParentEntity.
    ''' </summary>
    <Flags()> Public Enum ACTComponentTypes
        Contact = ParentEntity.Contact
        Company = ParentEntity.Company
        Group = ParentEntity.Group
    End Enum

    Private Shared _ACTApp As ActFramework
    Private Shared _ACTUI As ActApplication
    Private Shared _ACTUsers As User()
    Private Shared _DashboardForm As DashboardForm

    ''' <summary>
    ''' The ACT! session the panels read: handed in by ACT! or opened by the standalone logon.
    ''' </summary>
    Public Shared ReadOnly Property ACTApp() As ActFramework
        Get
            Return _ACTApp
        End Get
    End Property

    Public Shared Sub SetACTApp(ByVal Value As ActFramework)
        _ACTApp = Value
    End Sub

    ''' <summary>
    ''' The ACT! program window when the dashboard runs inside ACT!; Nothing when it runs alone.
    ''' </summary>
    Public Shared ReadOnly Property ACTUI() As ActApplication
        Get
            Return _ACTUI
        End Get
    End Property

    Public Shared Sub SetACTUI(ByVal Value As ActApplication)
        _ACTUI = Value
    End Sub

    ''' <summary>
    ''' True when the ACT! running is the version this plug-in was built for: the loaded ACT!
    ''' framework has the major version this assembly references.
    ''' </summary>
    Public Shared ReadOnly Property IsVersionAllowed() As Boolean
        Get
            Dim Running As Reflection.AssemblyName = GetType(ActFramework).Assembly.GetName
            For Each Built As Reflection.AssemblyName In GetType(Globals).Assembly.GetReferencedAssemblies
                If Built.Name = Running.Name Then Return Built.Version.Major = Running.Version.Major
            Next
            Return False
        End Get
    End Property

    ''' <summary>
    ''' The form that hosts the dashboard as an ACT! view; one per process.
    ''' </summary>
    Public Shared ReadOnly Property DashboardForm() As DashboardForm
        Get
            If _DashboardForm Is Nothing OrElse _DashboardForm.IsDisposed Then _DashboardForm = New DashboardForm
            Return _DashboardForm
        End Get
    End Property

    ''' <summary>
    ''' Reads the database's users once for the user pickers.
    ''' </summary>
    Public Shared Sub PopulateUsers()
        _ACTUsers = ACTApp.Users.Users
    End Sub

    Public Shared ReadOnly Property ACTUsers() As User()
        Get
            If _ACTUsers Is Nothing Then PopulateUsers()
            Return _ACTUsers
        End Get
    End Property

    ''' <summary>
    ''' The user with this display name, or Nothing.
    ''' </summary>
    Public Shared Function GetUserByName(ByVal DisplayName As String) As User
        For Each u As User In ACTUsers
            If u.DisplayName = DisplayName Then Return u
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' At logoff: the cached related records and users belong to the session being closed.
    ''' </summary>
    Public Shared Sub DisposeQueryEngine()
        ACTComponentController.ClearCache()
        _ACTUsers = Nothing
    End Sub

    ''' <summary>
    ''' The group that holds every contact, for queries that are not narrowed to a group.
    ''' </summary>
    Public Shared Function GetAllContactsGroup() As Group
        Return ACTApp.Groups.GetAllContactsGroup()
    End Function

    Public Shared Function IsErrorATimeoutMessage(ByVal ex As SqlException) As Boolean
        Return LCase(ex.Message).IndexOf("timeout") <> -1
    End Function

    ''' <summary>
    ''' Tells the user in the status line that ACT! took too long, and logs where.
    ''' </summary>
    Public Shared Sub ShowTimeoutError(ByVal ex As Exception, ByVal Where As String)
        ErrorController.HandleError(ex, "ACT! took too long to return the data (" & Where & ").  Please refine your filters to show less data.", False)
    End Sub

End Class
