' Stand-in for the members of ACT!'s main window (Act.UI) that the dashboard's ACT! panels (001)
' call: the view-changed event, revoking a command, layouts by type, the toolbar button's large
' image, finding and removing a bar's items, and scheduling an activity (the stand-in has no
' scheduling dialog: the activity is written as given, for the user logged on). A record type's
' layouts are the one in use and the type's layout files in the database's Layouts folder
' (Contact*.lay...): a layout file names the fields its detail view shows, one display name a line.
Imports System.IO
Imports Act.Framework
Imports Act.UI.LayoutDesigner

Namespace Act.UI

    Partial Public Class ActApplication
        Public Event CurrentViewChanged As EventHandler

        Public Sub RevokeCommand(ByVal Command As String)
            Commands.Remove(Command)
        End Sub
    End Class

    Partial Public Class UIActivityManager
        ''' <summary>The user logged on, as the grantor of changes to his own activities.</summary>
        Public ReadOnly Property SelfAsGrantor As Object
            Get
                Return Nothing
            End Get
        End Property

        Public Sub ScheduleNewActivity(ByVal Type As Act.Framework.Activities.ActivityType, ByVal StartTime As Date, ByVal EndTime As Date, ByVal Contacts As Act.Framework.Contacts.ContactList)
            If Contacts Is Nothing OrElse Contacts.Count = 0 Then Exit Sub
            Dim fw As ActFramework = Contacts(0).Framework
            Dim id As String = Guid.NewGuid.ToString
            Dim d As New Act.Framework.ComponentModel.DBFieldDescriptor("StartTime", "", "Date Time", "DATETIME", Nothing)
            fw.Execute("INSERT INTO TBL_ACTIVITY (ACTIVITYID, ACTIVITYTYPEID, ACTIVITYPRIORITYID, REGARDING, STARTTIME, ENDTIME, ISTIMELESS, ISCLEARED, MANAGERUSERNAME, CREATEDATE, EDITDATE) " &
                       "VALUES (@p0, @p1, 2, '', @p2, @p3, 0, 0, @p4, datetime('now'), datetime('now'))", id, Type.ActivityTypeId, d.ToDatabase(StartTime), d.ToDatabase(EndTime), fw.CurrentUser.DisplayName)
            For Each c As Act.Framework.Contacts.Contact In Contacts
                fw.Execute("INSERT INTO TBL_RECORDLINK VALUES ('ACTIVITY', @p0, 'CONTACT', @p1)", id, c.ID.ToString)
            Next
        End Sub
    End Class

    Partial Public Class UILayoutDesignerManager
        Friend App As ActApplication

        ''' <summary>The layouts of a record type's detail view: the one in use and the type's layout files.</summary>
        Public Function GetAvailableLayouts(ByVal Type As LayoutType) As LayoutFileInfo()
            Dim Result As New List(Of LayoutFileInfo) From {GetCurrentLayout(Type)}
            For Each f As String In Directory.GetFiles(LayoutsFolder, Type.ToString & "*.lay")
                If Not Result.Exists(Function(l) l.fileName = Path.GetFileName(f)) Then Result.Add(New LayoutFileInfo(Path.GetFileName(f), Type))
            Next
            Return Result.ToArray
        End Function

        ''' <summary>The display names of the fields the layout's file names; Nothing (every field) without a file.</summary>
        Friend Function LayoutFields(ByVal Layout As LayoutFileInfo) As String()
            Dim f As String = Path.Combine(LayoutsFolder, Layout.fileName)
            If Not File.Exists(f) Then Return Nothing
            Return File.ReadAllLines(f).Select(Function(l) l.Trim).Where(Function(l) l <> "").ToArray
        End Function

        Private ReadOnly Property LayoutsFolder As String
            Get
                Return Path.Combine(App.ActFramework.SupplementalFileManager.Workgroup.Path, "Layouts")
            End Get
        End Property
    End Class

End Namespace

Namespace Act.UI.LayoutDesigner

    Partial Public Structure LayoutFileInfo
        Public ReadOnly Property layoutName As String
            Get
                Return IO.Path.GetFileNameWithoutExtension(fileName)
            End Get
        End Property
    End Structure

End Namespace

Namespace Act.UI.Core

    Public Enum RegisterType
        Handler
    End Enum

    Partial Public Class CommandBarButton
        Public Property LargeImage As Image
    End Class

    Partial Public Class CommandBarControlCollection
        Public Function Contains(ByVal Command As String) As Boolean
            Return Item(Command) IsNot Nothing
        End Function

        Public Sub Remove(ByVal Control As CommandBarControl)
            Items.Remove(Control)
        End Sub
    End Class

End Namespace
