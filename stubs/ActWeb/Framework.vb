' Stand-in for Act.Web.Framework (ACT! Premium for Web): the base page of the web add-ons and
' the ACT! session that the web host keeps for each browser session.
Imports System.Web
Imports Act.Framework

Namespace Act.Web.Framework

    ''' <summary>The base of ACT! for Web's pages: they reach the ACT! session through ACTSessionManager.</summary>
    Public Class Page
        Inherits System.Web.UI.Page

        Protected ReadOnly Property ACTSessionManager() As ACTSessionManager
            Get
                Return Global.Act.Web.Framework.ACTSessionManager.Current
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The ACT! session of one browser session: the framework logged on to the database with the
    ''' user the web host names, and the session values (CurrentContactID...) of the record the
    ''' user has open. The host's settings are in the application domain's data (Act.Database,
    ''' Act.User, Act.Password, Act.CurrentContact: a contact's full name, Act.CurrentGroup: a
    ''' group's name).
    ''' </summary>
    Public Class ACTSessionManager
        Private ReadOnly _Framework As New ActFramework
        Private ReadOnly Values As New Hashtable

        Public Shared ReadOnly Property Current() As ACTSessionManager
            Get
                Dim Session As SessionState.HttpSessionState = HttpContext.Current.Session
                Dim m As ACTSessionManager = CType(Session("ACTSessionManager"), ACTSessionManager)
                If m Is Nothing Then
                    m = New ACTSessionManager
                    Session("ACTSessionManager") = m
                End If
                Return m
            End Get
        End Property

        Public Sub New()
            _Framework.LogOn(Setting("Act.Database"), Setting("Act.User"), Setting("Act.Password"))
            For Each c As Act.Framework.Contacts.Contact In _Framework.Contacts.GetContacts(Nothing)
                If c.FullName = Setting("Act.CurrentContact") Then
                    Values("CurrentContactID") = c.ID.ToString
                    Values("CurrentCompanyID") = c.CompanyID.ToString
                End If
            Next
            For Each g As Act.Framework.Groups.Group In _Framework.Groups.GetGroups(Nothing)
                If g.Name = Setting("Act.CurrentGroup") Then Values("CurrentGroupID") = g.ID.ToString
            Next
        End Sub

        Private Shared Function Setting(ByVal Name As String) As String
            Return CStr(AppDomain.CurrentDomain.GetData(Name))
        End Function

        Public ReadOnly Property Framework() As ActFramework
            Get
                Return _Framework
            End Get
        End Property

        Public Property ACTSession(ByVal Key As String) As Object
            Get
                Return Values(Key)
            End Get
            Set(ByVal value As Object)
                Values(Key) = value
            End Set
        End Property
    End Class

End Namespace
