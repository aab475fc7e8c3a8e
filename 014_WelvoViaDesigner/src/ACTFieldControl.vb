Imports Act.Framework.CustomEntities

''' <summary>
''' One cell of a screen (SubEntityForm): it makes the field control that its control item asks
''' for (a field's text box, memo, lookup, record manager or related-entity control; a child grid
''' for a relationship; a picture; a text) and passes its events on.
''' </summary>
Public Class ACTFieldControl
    Inherits UserControl

    ''' <summary>
    ''' Raised with this cell as sender whenever its field control raises ExitField, so listeners
    ''' learn which cell the user left rather than which inner control.
    ''' </summary>
    Public Event FieldChanged(ByVal sender As Object, ByVal e As EventArgs)

    Private _Field As Field
    Private _Relationship As Relationship
    Private _Image As Image
    Private _LabelText As String

    ''' <summary>
    ''' ControlItem, Entity and EntityList are read when Field, Relationship or LabelText builds a
    ''' field control, so they must be set first; changing them later does not reach a control
    ''' already made.
    ''' </summary>
    Public Property ControlItem As Layout.ControlItem
    Public Property Entity As CustomSubEntity
    Public Property EntityList As CustomEntityList(Of CustomSubEntity)
    ''' <summary>
    ''' Row and Column start at -1, and nothing in this class changes them.
    ''' </summary>
    Public Property Row As Integer = -1
    Public Property Column As Integer = -1

    ''' <summary>The field control made for the control item.</summary>
    Public ReadOnly Property FieldControl As BaseFieldControl

    ''' <summary>
    ''' Setting a field builds a new field control. The tests run in order and the first match wins:
    ''' memo, related entity, lookup or contact/company/group/opportunity/activity field, Url type,
    ''' a name ending in MANAGERUSERNAME (any case), then a plain text box. For example, a lookup
    ''' field named SALESMANAGERUSERNAME gets a LookupFieldControl, not a record manager.
    ''' </summary>
    Public Property Field As Field
        Get
            Return _Field
        End Get
        Set(ByVal value As Field)
            _Field = value
            ' Nothing only clears the stored field; the field control already shown stays in
            ' place.
            If value Is Nothing Then Return
            If value.IsMemoField Then
                SetFieldControl(New MemoFieldControl(value, ControlItem, Entity, EntityList))
            ElseIf value.IsRelatedEntityField Then
                SetFieldControl(New RelatedEntityFieldControl(value, ControlItem, Entity, EntityList))
            ElseIf value.IsLookupField OrElse value.IsContactField OrElse value.IsCompanyField OrElse value.IsGroupField OrElse value.IsOpportunityField OrElse value.IsActivityField Then
                SetFieldControl(New LookupFieldControl(value, ControlItem, Entity, EntityList))
            ElseIf value.ACTFieldType = MetaDataManager.FieldDataTypes.Url Then
                SetFieldControl(New FileLinkFieldControl(value, ControlItem, Entity, EntityList))
            ElseIf value.Name.EndsWith("MANAGERUSERNAME", StringComparison.OrdinalIgnoreCase) Then
                SetFieldControl(New RecordManagerFieldControl(value, ControlItem, Entity, EntityList))
            Else
                SetFieldControl(New TextBoxFieldControl(value, ControlItem, Entity, EntityList))
            End If
        End Set
    End Property

    Public Property Relationship As Relationship
        Get
            Return _Relationship
        End Get
        Set(ByVal value As Relationship)
            _Relationship = value
            ' As with Field, Nothing is stored but the previous control is kept; any other
            ' relationship replaces it with a child grid.
            If value IsNot Nothing Then SetFieldControl(New GridFieldControl(value, ControlItem, Entity, EntityList))
        End Set
    End Property

    Public Property Image As Image
        Get
            Return _Image
        End Get
        Set(ByVal value As Image)
            _Image = value
            ' Unlike Field and Relationship, every assignment replaces the current control with a
            ' picture control, even when the value is Nothing.
            SetFieldControl(New StaticPictureFieldControl(value))
        End Set
    End Property

    Public Property LabelText As String
        Get
            Return _LabelText
        End Get
        Set(ByVal value As String)
            _LabelText = value
            ' With no control yet, the text becomes a static text control; otherwise only an
            ' existing label's text changes and the control is kept.
            If FieldControl Is Nothing Then
                SetFieldControl(New StaticTextFieldControl(value, ControlItem))
                ' SetFieldControl may have put the control item's label text on the label, so the
                ' given text is written again to take precedence.
                FieldControl.Label.Text = value
            ElseIf FieldControl.Label IsNot Nothing Then
                FieldControl.Label.Text = value
            End If
        End Set
    End Property

    Public Property LabelFont As Font
        Get
            ' Without a control or label, the getters report the cell's own Font and ForeColor,
            ' and the setters do nothing.
            Return If(FieldControl Is Nothing OrElse FieldControl.Label Is Nothing, Font, FieldControl.Label.Font)
        End Get
        Set(ByVal value As Font)
            If FieldControl IsNot Nothing AndAlso FieldControl.Label IsNot Nothing Then FieldControl.Label.Font = value
        End Set
    End Property

    Public Property LabelTextColor As Color
        Get
            Return If(FieldControl Is Nothing OrElse FieldControl.Label Is Nothing, ForeColor, FieldControl.Label.ForeColor)
        End Get
        Set(ByVal value As Color)
            If FieldControl IsNot Nothing AndAlso FieldControl.Label IsNot Nothing Then FieldControl.Label.ForeColor = value
        End Set
    End Property

    Public Property LabelVisible As Boolean
        Get
            Return FieldControl IsNot Nothing AndAlso FieldControl.Label IsNot Nothing AndAlso FieldControl.Label.Visible
        End Get
        Set(ByVal value As Boolean)
            If FieldControl IsNot Nothing AndAlso FieldControl.Label IsNot Nothing Then FieldControl.Label.Visible = value
        End Set
    End Property

    Public Property LabelWidth As Integer
        Get
            Return If(FieldControl Is Nothing, 0, FieldControl.LabelWidth)
        End Get
        Set(ByVal value As Integer)
            If FieldControl IsNot Nothing Then FieldControl.LabelWidth = value
            ' The cell is refitted after the width changes, so its size follows the field
            ' control's new total width.
            FitFieldControl()
        End Set
    End Property

    Public ReadOnly Property InputControl As Control
        Get
            Return If(FieldControl Is Nothing, Nothing, FieldControl.InputControl)
        End Get
    End Property

    Public ReadOnly Property FieldDescriptor As System.ComponentModel.PropertyDescriptor
        Get
            Return If(Field Is Nothing, Nothing, Field.FieldDescriptor)
        End Get
    End Property

    Public ReadOnly Property HasError As Boolean
        Get
            Return FieldControl IsNot Nothing AndAlso FieldControl.HasError
        End Get
    End Property

    ''' <summary>In design mode the field cannot be edited (it is being placed).</summary>
    Public WriteOnly Property SetDesignMode As Boolean
        Set(ByVal value As Boolean)
            ' This only touches an input control that already exists, so it must be set again
            ' after a new field control is made.
            If InputControl IsNot Nothing Then InputControl.Enabled = Not value
        End Set
    End Property

    ''' <summary>The selected cell of a screen being designed is framed.</summary>
    Public WriteOnly Property SetSelectedMode As Boolean
        Set(ByVal value As Boolean)
            BorderStyle = If(value, BorderStyle.FixedSingle, BorderStyle.None)
        End Set
    End Property

    Public Sub PerformValidation()
        If FieldControl IsNot Nothing Then FieldControl.ValidateMe()
    End Sub

    Public Sub CleanUp()
        If FieldControl IsNot Nothing Then FieldControl.CleanUp()
    End Sub

    ''' <summary>The items of the field's drop-down list.</summary>
    Public Function GetFullPickList() As String()
        Dim box As ComboBox = TryCast(InputControl, ComboBox)
        ' An input that is not a combo box has no pick list: an empty array comes back here, and
        ' the other pick list methods do nothing.
        If box Is Nothing Then Return New String() {}
        Return box.Items.Cast(Of Object).Select(Function(i) i.ToString).ToArray
    End Function

    Public Sub AddPickListItem(ByVal Item As String)
        Dim box As ComboBox = TryCast(InputControl, ComboBox)
        ' Contains keeps duplicates out, so adding an item already listed leaves the list
        ' unchanged.
        If box IsNot Nothing AndAlso Not box.Items.Contains(Item) Then box.Items.Add(Item)
    End Sub

    Public Sub RemovePickListItem(ByVal Item As String)
        Dim box As ComboBox = TryCast(InputControl, ComboBox)
        If box IsNot Nothing Then box.Items.Remove(Item)
    End Sub

    Public Sub ClearPickListItems()
        Dim box As ComboBox = TryCast(InputControl, ComboBox)
        If box IsNot Nothing Then box.Items.Clear()
    End Sub

    Private Sub SetFieldControl(ByVal Control As BaseFieldControl)
        ' The old control's handlers are detached and it is taken out of Controls first, so its
        ' events no longer resize this cell or raise FieldChanged.
        If FieldControl IsNot Nothing Then
            RemoveHandler FieldControl.Resized, AddressOf FieldControl_Resized
            RemoveHandler FieldControl.ExitField, AddressOf FieldControl_ExitField
            RemoveHandler FieldControl.Clicked, AddressOf FieldControl_Clicked
            RemoveHandler FieldControl.MouseMoved, AddressOf FieldControl_MouseMoved
            Controls.Remove(FieldControl)
        End If
        ' This writes the backing field of the read-only FieldControl property, and it is the only
        ' place that value is set.
        _FieldControl = Control
        ' Each control is handed its item through the property: the text and picture controls are
        ' made without it, and the grid fills itself when handed it.
        Control.ControlItem = ControlItem
        ' The label shows the control item's label text (the field's name unless the screen names another).
        If ControlItem IsNot Nothing AndAlso Control.Label IsNot Nothing Then
            _LabelText = ControlItem.LabelText
            Control.Label.Text = _LabelText
        End If
        ' Filling the cell keeps the control's origin at the cell's origin; the event hooks are in
        ' place before the control is added and fitted.
        Control.Dock = DockStyle.Fill
        AddHandler Control.Resized, AddressOf FieldControl_Resized
        AddHandler Control.ExitField, AddressOf FieldControl_ExitField
        AddHandler Control.Clicked, AddressOf FieldControl_Clicked
        AddHandler Control.MouseMoved, AddressOf FieldControl_MouseMoved
        Controls.Add(Control)
        ' The cell is sized once here; later size changes arrive through the Resized handler.
        FitFieldControl()
    End Sub

    ''' <summary>The cell takes its field control's size (label, input and, while an error is set, its marker).</summary>
    Private Sub FitFieldControl()
        ' For example, a control that reports TotalWidth 250 and TotalHeight 24 makes the cell 250
        ' by 24.
        If FieldControl IsNot Nothing Then Size = New Size(FieldControl.TotalWidth, FieldControl.TotalHeight)
    End Sub

    Private Sub FieldControl_Resized(ByVal sender As Object, ByVal e As EventArgs)
        FitFieldControl()
    End Sub

    ''' <summary>The field control fills the cell, so its click and drag are the cell's (the screen designer selects and drags cells).</summary>
    Private Sub FieldControl_Clicked(ByVal sender As Object, ByVal e As EventArgs)
        ' A click is replayed as a single left-button mouse-down at (0, 0) with no wheel delta, so
        ' the cell's MouseDown handlers treat it as a press on the cell itself.
        OnMouseDown(New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
    End Sub

    Private Sub FieldControl_MouseMoved(ByVal sender As Object, ByVal e As MouseEventArgs)
        ' Moves are passed on unchanged, so a drag that starts on the field control reaches the
        ' cell's MouseMove handlers.
        OnMouseMove(e)
    End Sub

    Private Sub FieldControl_ExitField(ByVal sender As Object, ByVal e As EventArgs)
        ' The field control's EventArgs is forwarded as is, but the sender becomes this cell.
        RaiseEvent FieldChanged(Me, e)
    End Sub
End Class
