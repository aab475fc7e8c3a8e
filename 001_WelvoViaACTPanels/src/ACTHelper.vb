' Builds ACT! activity filters that match a list of activity priority or activity type names,
' turning each known name into its numeric ID.
Imports Act.Framework.Activities
Imports Act.Framework.Contacts
Imports Act.Framework

Public Class ACTHelper

    Public Shared Function GetActivityPriorityFilterCriteria(ByVal ACTApp As ActFramework, ByVal Priorities() As String) As ActivityInFilterCriteria
        Dim i As String = 0, AP As ActivityPriority
        Dim aryIDs(Priorities.Length - 1) As Integer
        For Each ap_name As String In Priorities
            ' Unknown names are skipped and i advances only for found ones, so the IDs of found
            ' names are packed at the front of the array.
            AP = ACTApp.Activities.GetActivityPriority(ap_name)
            If AP Is Nothing = False Then
                aryIDs(i) = AP.Id
                i += 1
            End If
        Next

        ' The filter matches activities whose Priority is any ID in the array.
        GetActivityPriorityFilterCriteria = New ActivityInFilterCriteria(New ActivityFieldDescriptor(ActivityField.Priority), aryIDs)
    End Function

    Public Shared Function GetActivityTypeFilterCriteria(ByVal ACTApp As ActFramework, ByVal Types() As String) As ActivityInFilterCriteria
        Dim i As Long = 0, AT As ActivityType
        Dim aryIDs(Types.Length - 1) As Integer
        For Each At_name As String In Types
            AT = ACTApp.Activities.GetActivityType(At_name)
            If AT Is Nothing = False Then
                aryIDs(i) = AT.ActivityTypeId
                i += 1
            End If
        Next

        GetActivityTypeFilterCriteria = New ActivityInFilterCriteria(New ActivityFieldDescriptor(ActivityField.ActivityTypeId), aryIDs)
    End Function
End Class
