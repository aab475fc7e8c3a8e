' Stand-in for ACT!'s framework object (Act.Framework.ActFramework): LogOn opens the database that a
' .pad file names, checks the user's password, and hands out the managers that read and write the
' database through SQL. A .pad file is plain text, one setting a line:
'     Name=Demo
'     File=Demo.sqlite        (the SQLite file, relative to the .pad file's folder)
Imports System.IO
Imports Act.Data
Imports Act.Framework.Activities
Imports Act.Framework.Companies
Imports Act.Framework.Contacts
Imports Act.Framework.CustomEntities
Imports Act.Framework.Groups
Imports Act.Framework.Histories
Imports Act.Framework.Notes
Imports Act.Framework.Opportunities
Imports Act.Framework.PickLists
Imports Act.Framework.Users

Namespace Act.Framework

    Public Class ActFramework
        Friend ConnectionString As String

        Public ReadOnly Property CurrentDatabase As String
        Public ReadOnly Property CurrentUser As User
        Public ReadOnly Property SessionManager As SessionManager
        Public ReadOnly Property Contacts As ContactManager
        Public ReadOnly Property Companies As CompanyManager
        Public ReadOnly Property Groups As GroupManager
        Public ReadOnly Property Opportunities As OpportunityManager
        Public ReadOnly Property Activities As ActivityManager
        Public ReadOnly Property Histories As HistoryManager
        Public ReadOnly Property Notes As NoteManager
        Public ReadOnly Property PickLists As PickListManager
        Public ReadOnly Property CustomEntities As CustomEntityManager

        ''' <summary>Opens the database named by the .pad file as UserName; a wrong password is refused.</summary>
        Public Sub LogOn(ByVal DatabasePath As String, ByVal UserName As String, ByVal Password As String)
            Dim name As String = Path.GetFileNameWithoutExtension(DatabasePath)
            Dim file As String = ""
            For Each line As String In System.IO.File.ReadAllLines(DatabasePath)
                Dim i As Integer = line.IndexOf("="c)
                If i > 0 AndAlso line.Substring(0, i).Trim.ToUpper = "NAME" Then name = line.Substring(i + 1).Trim
                If i > 0 AndAlso line.Substring(0, i).Trim.ToUpper = "FILE" Then file = line.Substring(i + 1).Trim
            Next
            If file = "" Then Throw New PADObjectException(DatabasePath & " names no database file.")
            file = Path.Combine(Path.GetDirectoryName(Path.GetFullPath(DatabasePath)), file)
            If Not System.IO.File.Exists(file) Then Throw New FileNotFoundException("The database file does not exist.", file)

            Dim conn As String = SqlFile.ConnectionStringFor(file)
            Dim users As DataTable = SqlFile.Query(conn, "SELECT * FROM TBL_USER WHERE LOGONNAME = @p0 AND COALESCE(PASSWORD, '') = @p1 AND STATUS = 'Active'", UserName, If(Password, ""))
            If users.Rows.Count = 0 Then Throw New InvalidLogonException("The user name or password is incorrect for the database " & name & ".")
            SqlFile.Execute(conn, "UPDATE TBL_USER SET LASTLOGONDATE = datetime('now') WHERE USERID = @p0", users.Rows(0)("USERID"))

            ConnectionString = conn
            _CurrentDatabase = name
            _CurrentUser = User.FromRow(Me, users.Rows(0))
            _SessionManager = New SessionManager(New CommandLoader(conn))
            _Contacts = New ContactManager(Me)
            _Companies = New CompanyManager(Me)
            _Groups = New GroupManager(Me)
            _Opportunities = New OpportunityManager(Me)
            _Activities = New ActivityManager(Me)
            _Histories = New HistoryManager(Me)
            _Notes = New NoteManager(Me)
            _PickLists = New PickListManager(Me)
            _CustomEntities = New CustomEntityManager(Me)
        End Sub

        Public Sub LogOff()
            ConnectionString = Nothing
            _CurrentDatabase = Nothing
            _CurrentUser = Nothing
            _SessionManager = Nothing
            _Contacts = Nothing
            _Companies = Nothing
            _Groups = Nothing
            _Opportunities = Nothing
            _Activities = Nothing
            _Histories = Nothing
            _Notes = Nothing
            _PickLists = Nothing
            _CustomEntities = Nothing
        End Sub

        Friend Function Query(ByVal SQL As String, ByVal ParamArray Values() As Object) As DataTable
            Return SqlFile.Query(ConnectionString, SQL, Values)
        End Function
    End Class

    ''' <summary>The session; its CommandLoader is not public (callers reach it by reflection).</summary>
    Public Class SessionManager
        Friend Sub New(ByVal Loader As CommandLoader)
            CommandLoader = Loader
        End Sub

        Friend ReadOnly Property CommandLoader As CommandLoader
    End Class

End Namespace
