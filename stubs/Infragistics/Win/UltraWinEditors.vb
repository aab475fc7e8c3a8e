' Stand-in for Infragistics.Win.UltraWinEditors.UltraComboEditor: a combo of value/text items. The
' grid uses it as a column's EditorControl (its items fill the grid's drop-down cell editor).
Imports System.ComponentModel

Namespace Infragistics.Win.UltraWinEditors

    Public Class UltraComboEditor
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly _combo As New ComboBox With {.Dock = DockStyle.Fill}

        Public Sub New()
            Items = New ValueListItemsCollection(Function() DisplayMember)
            Controls.Add(_combo)
        End Sub

        Public ReadOnly Property Items As ValueListItemsCollection
        ''' <summary>The property of an item's value whose text is shown.</summary>
        Public Property DisplayMember As String
        Public Property DropDownStyle As DropDownStyle
        Public Property LimitToList As Boolean
        Public Property SortStyle As ValueListSortStyle
        Public Property SyncWithCurrencyManager As Boolean

        ''' <summary>The items in SortStyle order.</summary>
        Friend Function ListedItems() As List(Of ValueListItem)
            Select Case SortStyle
                Case ValueListSortStyle.Ascending : Return Items.OrderBy(Function(i) i.DisplayText, StringComparer.CurrentCultureIgnoreCase).ToList()
                Case ValueListSortStyle.Descending : Return Items.OrderByDescending(Function(i) i.DisplayText, StringComparer.CurrentCultureIgnoreCase).ToList()
                Case Else : Return Items.ToList()
            End Select
        End Function

        Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
            MyBase.OnVisibleChanged(e)
            _combo.Items.Clear()
            _combo.Items.AddRange(ListedItems().ToArray())
            _combo.DropDownStyle = If(DropDownStyle = DropDownStyle.DropDownList, ComboBoxStyle.DropDownList, ComboBoxStyle.DropDown)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
