' Stand-in for the activities and histories that the Designer's scripts create: an activity
' template is written as a TBL_ACTIVITY row linked to its contacts; a history as a TBL_HISTORY row.
Imports Act.Framework.MutableEntities

Namespace Act.Framework.Entities

    ''' <summary>Any record.</summary>
    Public MustInherit Class Entity
    End Class

    ''' <summary>Any list of records.</summary>
    Public Interface EntityList
        Inherits IList
        Function GetEntity(ByVal Index As Integer) As Entity
    End Interface

End Namespace

Namespace Act.Framework.MutableEntities

    ''' <summary>Any list of records that can be changed (contacts, companies, groups...).</summary>
    Public Interface MutableEntityList
        Inherits Entities.EntityList
    End Interface

End Namespace

Namespace Act.Framework

    Partial Public Class EntityList(Of T)
        Implements MutableEntityList

        Public Function GetEntity(ByVal Index As Integer) As Entities.Entity Implements Entities.EntityList.GetEntity
            Return CType(CObj(Me(Index)), Entities.Entity)
        End Function
    End Class

End Namespace

Namespace Act.Framework.Activities

    Public Interface IActivity
    End Interface

    Partial Public Class Activity
        Implements IActivity
    End Class

    ''' <summary>A new activity: its type, times, user, contacts, regarding and details; Update writes it.</summary>
    Public Class ActivityTemplate
        Private ReadOnly Framework As ActFramework

        Friend Sub New(ByVal Framework As ActFramework, ByVal TypeID As Integer, ByVal StartTime As Date, ByVal EndTime As Date, ByVal UserID As Guid)
            Me.Framework = Framework
            Me.TypeID = TypeID
            Me.StartTime = StartTime
            Me.EndTime = EndTime
            Me.UserID = UserID
        End Sub

        Private ReadOnly TypeID As Integer
        Private ReadOnly UserID As Guid
        Public ReadOnly Property ActivityId As Guid = Guid.NewGuid
        Public ReadOnly Property ActivityContacts As New List(Of Contacts.Contact)
        Public Property StartTime As Date
        Public Property EndTime As Date
        Public Property Regarding As String
        Public Property Details As String

        Public Sub Update()
            Dim f As New ComponentModel.DBFieldDescriptor("StartTime", "", "Date Time", "DATETIME", Nothing)
            Dim user As String = CStr(Framework.Query("SELECT DISPLAYNAME FROM TBL_USER WHERE USERID = @p0", UserID.ToString).Rows.Cast(Of DataRow).Select(Function(r) r(0)).FirstOrDefault)
            Framework.Execute("DELETE FROM TBL_ACTIVITY WHERE ACTIVITYID = @p0", ActivityId.ToString)
            Framework.Execute("INSERT INTO TBL_ACTIVITY (ACTIVITYID, ACTIVITYTYPEID, ACTIVITYPRIORITYID, REGARDING, STARTTIME, ENDTIME, ISTIMELESS, ISCLEARED, MANAGERUSERNAME) VALUES (@p0, @p1, 1, @p2, @p3, @p4, 0, 0, @p5)",
                              ActivityId.ToString, TypeID, Regarding, f.ToDatabase(StartTime), f.ToDatabase(EndTime), user)
            Framework.Execute("DELETE FROM TBL_RECORDLINK WHERE ENTITY = 'ACTIVITY' AND RECORDID = @p0", ActivityId.ToString)
            For Each c As Contacts.Contact In ActivityContacts
                Framework.Execute("INSERT INTO TBL_RECORDLINK VALUES ('ACTIVITY', @p0, 'CONTACT', @p1)", ActivityId.ToString, c.ID.ToString)
            Next
            Framework.Activities.OnCreateActivityComplete(ActivityId)
        End Sub
    End Class

    Partial Public Class ActivityManager
        Public Function CreateActivity(ByVal Type As ActivityType, ByVal StartTime As Date, ByVal EndTime As Date, ByVal UserID As Guid) As ActivityTemplate
            Return New ActivityTemplate(Framework, Type.ActivityTypeId, StartTime, EndTime, UserID)
        End Function

        Public Function CreateActivity(ByVal Type As StandardActivityType) As ActivityTemplate
            Return New ActivityTemplate(Framework, GetActivityType(Type).ActivityTypeId, Now, Now.AddHours(1), Framework.CurrentUser.ID)
        End Function
    End Class

End Namespace
