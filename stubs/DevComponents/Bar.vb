' Stand-in for DevComponents DotNetBar's Bar, the tool bar of ACT!'s main window ("ACT! Toolbar"),
' as the Designer uses it: its items are kept in order and found by name; they are not drawn.
Namespace DevComponents.DotNetBar

    ''' <summary>A bar's items, in order, found by name.</summary>
    Public Class BarItemsCollection
        Inherits System.Collections.ObjectModel.Collection(Of BaseItem)

        Public Overloads Sub Add(ByVal Item As BaseItem, ByVal Index As Integer)
            Insert(Math.Max(0, Math.Min(Index, Count)), Item)
        End Sub

        Default Public Overloads ReadOnly Property Item(ByVal Name As String) As BaseItem
            Get
                Return Items.FirstOrDefault(Function(i) i.Name = Name)
            End Get
        End Property
    End Class

    Public Class Bar
        Inherits Control

        Public ReadOnly Property Items As New BarItemsCollection
    End Class

End Namespace
