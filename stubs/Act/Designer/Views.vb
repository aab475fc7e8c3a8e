' Stand-in for ACT!'s record lists and detail views as the Designer's record grid, tabs and list
' view use them (Act.Framework.CustomEntities, Act.UI): a custom table's record list binds a grid
' by the fields it is given (FieldDescriptors).
Imports System.ComponentModel

Namespace Act.Framework.CustomEntities

    Partial Public Class CustomEntityList(Of T)
        Implements ITypedList

        Private Columns As PropertyDescriptorCollection

        ''' <summary>
        ''' The columns a grid bound to the list shows: its FieldDescriptors, else the record's own
        ''' properties until a caller adds columns of its own to the collection (the dashboard's list does).
        ''' </summary>
        Public Function GetItemProperties(ByVal listAccessors() As PropertyDescriptor) As PropertyDescriptorCollection Implements ITypedList.GetItemProperties
            If FieldDescriptors.Count > 0 Then Return New PropertyDescriptorCollection(FieldDescriptors.Distinct.ToArray)
            Dim Own As PropertyDescriptorCollection = TypeDescriptor.GetProperties(GetType(T))
            If Columns Is Nothing Then Columns = New PropertyDescriptorCollection(Own.Cast(Of PropertyDescriptor).ToArray)
            If Columns.Cast(Of PropertyDescriptor).Any(Function(p) Not Own.Contains(p)) Then
                For Each p As PropertyDescriptor In Own
                    Columns.Remove(p)
                Next
            End If
            Return Columns
        End Function

        Public Function GetListName(ByVal listAccessors() As PropertyDescriptor) As String Implements ITypedList.GetListName
            Return ""
        End Function
    End Class

End Namespace
