Imports System.ComponentModel

''' <summary>
''' Orders items by the value one property descriptor reads from them, for List.Sort.
''' </summary>
Public Class PropertyComparer(Of T)
    Inherits Comparer(Of T)

    Private _property As PropertyDescriptor
    Private _direction As ListSortDirection

    Public Sub New(ByVal [property] As PropertyDescriptor, ByVal direction As ListSortDirection)
        Me._property = [property]
        Me._direction = direction
    End Sub

    Public Overrides Function Compare(ByVal x As T, ByVal y As T) As Integer
        Dim result As Integer = Comparer.Default.Compare(_property.GetValue(x), _property.GetValue(y))
        If _direction = ListSortDirection.Descending Then Return -result
        Return result
    End Function
End Class
