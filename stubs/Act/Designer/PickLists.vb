' Stand-in for ACT!'s pick lists as the Designer defines them: found by name, created and updated
' in TBL_PICKLIST / TBL_PICKLISTITEM.
Namespace Act.Framework.PickLists

    Public Enum PickListType
        CharacterStandard
        CharacterNumeric
        SystemNumeric
        Value
    End Enum

    Partial Public Class PickList
        Friend ID As String
        Public Property Type As PickListType
    End Class

    Partial Public Class PickListItem
        Public Sub New()
        End Sub

        Public Sub New(ByVal Value As String)
            Me.Value = Value
        End Sub

        Public Sub New(ByVal Value As String, ByVal Description As String)
            Me.Value = Value
            Me.Description = Description
        End Sub

        Public Property Description As String
    End Class

    ''' <summary>A pick list's items, found by value as well.</summary>
    Public Class PickListItemCollection
        Inherits List(Of PickListItem)

        Public Function FindByStringValue(ByVal Value As String, Optional ByVal IgnoreCase As Boolean = True) As PickListItem
            Return Find(Function(i) String.Equals(i.Value, Value, If(IgnoreCase, StringComparison.OrdinalIgnoreCase, StringComparison.Ordinal)))
        End Function
    End Class

    Partial Public Class PickListManager
        ''' <summary>The pick list of this ID, or Nothing.</summary>
        Public Function GetPickList(ByVal ID As Guid) As PickList
            Return GetPickLists().Find(Function(p) String.Equals(p.ID, ID.ToString, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>A new, empty pick list; UpdatePickList saves it.</summary>
        Public Function CreatePickList(ByVal Type As PickListType, ByVal Name As String) As PickList
            Dim list As New PickList With {.ID = Guid.NewGuid.ToString, .Name = Name, .Type = Type}
            Framework.Execute("INSERT INTO TBL_PICKLIST (PICKLISTID, NAME, LIMITTOLIST) VALUES (@p0, @p1, 0)", list.ID, Name)
            Return list
        End Function

        ''' <summary>Saves the list's items.</summary>
        Public Sub UpdatePickList(ByVal List As PickList)
            Framework.Execute("DELETE FROM TBL_PICKLISTITEM WHERE PICKLISTID = @p0", List.ID)
            For i As Integer = 0 To List.Items.Count - 1
                Framework.Execute("INSERT INTO TBL_PICKLISTITEM VALUES (@p0, @p1, @p2, @p3)", List.ID, i + 1, List.Items(i).Value, List.Items(i).Description)
            Next
        End Sub
    End Class

End Namespace
