' Stand-in for Infragistics.Win.UltraWinGrid.UltraCombo: a drop-down list of the bound rows, showing
' DisplayMember and giving ValueMember as Value.

Namespace Infragistics.Win.UltraWinGrid

    ''' <summary>
    ''' Shows only the DisplayMember text of each filtered-in row in a plain ComboBox, unlike
    ''' Infragistics, whose drop-down is a grid of the rows' columns.
    ''' </summary>
    Public Class UltraCombo
        Inherits UltraGridBase

        Private WithEvents _combo As ComboBox
        Private _rows As New List(Of UltraGridRow)
        Private _selectedRow As UltraGridRow
        Private _filling As Boolean

        Public Event ValueChanged As EventHandler

        Public Sub New()
            _combo = New ComboBox With {.Dock = DockStyle.Fill, .DropDownStyle = ComboBoxStyle.DropDownList}
            Controls.Add(_combo)
            Height = _combo.Height
        End Sub

        Public Property DisplayMember As String
        Public Property ValueMember As String
        Public Property DisplayStyle As EmbeddableElementDisplayStyle
        ''' <summary>
        ''' Stored but never read in this stub, unlike Infragistics, which applies LimitToList and
        ''' CharacterCasing to text typed into the edit portion.
        ''' </summary>
        Public Property LimitToList As Boolean
        Public Property CharacterCasing As CharacterCasing

        Public Property DropDownStyle As UltraComboStyle
            Get
                Return If(_combo.DropDownStyle = ComboBoxStyle.DropDownList, UltraComboStyle.DropDownList, UltraComboStyle.DropDown)
            End Get
            Set(ByVal value As UltraComboStyle)
                _combo.DropDownStyle = If(value = UltraComboStyle.DropDownList, ComboBoxStyle.DropDownList, ComboBoxStyle.DropDown)
            End Set
        End Property

        Public Property SelectedRow As UltraGridRow
            Get
                Return _selectedRow
            End Get
            Set(ByVal value As UltraGridRow)
                If value Is _selectedRow Then Return
                Dim old = Me.Value
                _selectedRow = value
                If _combo IsNot Nothing AndAlso Not _filling Then
                    _filling = True
                    _combo.SelectedIndex = _rows.IndexOf(value)
                    _filling = False
                End If
                If Not Object.Equals(old, Me.Value) Then RaiseEvent ValueChanged(Me, EventArgs.Empty)
            End Set
        End Property

        ''' <summary>The ValueMember of the selected row (the row's item with no ValueMember).</summary>
        Public Property Value As Object
            Get
                If _selectedRow Is Nothing Then Return Nothing
                Return CellOf(_selectedRow, ValueMember, _selectedRow.ListObject)
            End Get
            Set(ByVal value As Object)
                SelectedRow = _rows.FirstOrDefault(Function(r) Object.Equals(CellOf(r, ValueMember, r.ListObject), value))
            End Set
        End Property

        Private Shared Function CellOf(ByVal row As UltraGridRow, ByVal key As String, ByVal fallback As Object) As Object
            If String.IsNullOrEmpty(key) OrElse Not row.Cells.HasCell(key) Then Return fallback
            Return row.Cells(key).Value
        End Function

        ''' <summary>Fills the list from the rows again, keeping the selected item.</summary>
        Friend Overrides Sub InvalidateView()
            If _combo Is Nothing Then Return
            Dim selectedItem = If(_selectedRow Is Nothing, Nothing, _selectedRow.ListObject)
            _rows = Rows.GetFilteredInNonGroupByRows().ToList()
            _filling = True
            _combo.Items.Clear()
            For Each r In _rows
                _combo.Items.Add(Convert.ToString(CellOf(r, DisplayMember, r.ListObject)))
            Next
            _selectedRow = _rows.FirstOrDefault(Function(r) r.ListObject Is selectedItem AndAlso selectedItem IsNot Nothing)
            _combo.SelectedIndex = _rows.IndexOf(_selectedRow)
            _filling = False
        End Sub

        Private Sub Combo_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _combo.SelectedIndexChanged
            If Not _filling Then SelectedRow = If(_combo.SelectedIndex < 0, Nothing, _rows(_combo.SelectedIndex))
        End Sub
    End Class

End Namespace
