' Stand-in for the parts of ACT!'s framework that the licence manager (011) calls to check an
' administrator's log-on and list a database's users: the log-on errors it tells apart, the roles
' (a role equals another of the same name), the user list of TBL_USER with each user's status.
Imports Act.Framework.Users

Namespace Act.Framework

    Partial Public Class ActFramework
        Public ReadOnly Property IsLoggedOn As Boolean
            Get
                Return ConnectionString IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property Roles As New RoleManager

        Public ReadOnly Property Users As UserManager
            Get
                Return New UserManager(Me)
            End Get
        End Property
    End Class

    ''' <summary>The user name or password is wrong for the database.</summary>
    Public Class InvalidLogonException
        Inherits UnauthorizedAccessException

        Public Sub New(ByVal Message As String)
            MyBase.New(Message)
        End Sub
    End Class

    ''' <summary>The .pad file does not name a database.</summary>
    Public Class PADObjectException
        Inherits Exception

        Public Sub New(ByVal Message As String)
            MyBase.New(Message)
        End Sub
    End Class

End Namespace

Namespace Act.Framework.Users

    Public Enum Status
        Active
        Inactive
        [ReadOnly]
    End Enum

    Partial Public Class User
        Private _status As Status

        Public ReadOnly Property Status As Status
            Get
                Return _status
            End Get
        End Property
    End Class

    Partial Public Class Role
        Public Shared Operator =(ByVal a As Role, ByVal b As Role) As Boolean
            If a Is Nothing OrElse b Is Nothing Then Return a Is b
            Return String.Equals(a.Name, b.Name, StringComparison.OrdinalIgnoreCase)
        End Operator

        Public Shared Operator <>(ByVal a As Role, ByVal b As Role) As Boolean
            Return Not a = b
        End Operator
    End Class

    Public Class RoleManager
        Public ReadOnly Property Role_Administrator As New Role With {.Name = "Administrator"}
    End Class

    ''' <summary>The database's users (TBL_USER), whatever their status.</summary>
    Public Class UserManager
        Private ReadOnly Framework As ActFramework

        Friend Sub New(ByVal Framework As ActFramework)
            Me.Framework = Framework
        End Sub

        Public ReadOnly Property Users As User()
            Get
                Return Framework.Query("SELECT * FROM TBL_USER ORDER BY LOGONNAME").Rows.Cast(Of DataRow).
                    Select(Function(row) User.FromRow(Framework, row)).ToArray()
            End Get
        End Property
    End Class

End Namespace
