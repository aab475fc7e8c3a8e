' Edits one text field of a custom sub-entity in a multiline text box and keeps the box and the
' entity's stored value in step in both directions. The constructor binds the inner controls to
' the entity and its list, fills the box from the field, and subscribes to the entity's
' field-change event. Typing writes through the Value property, and outside changes to the field
' come back through SetLookupFieldValues. The FieldUpdating flag links the two paths, so a write
' started by this control does not overwrite the box while that write is still running.
Option Explicit On 

Imports Act.Framework.CustomEntities
Imports Act.Framework.ComponentModel
Imports Act.Framework.ComponentModel.Core

Public Class MemoFieldControl
    Inherits BaseFieldControl

    ''' <summary>
    ''' The same list that is handed to txtText, exposed read-only through CustomEntityList.
    ''' </summary>
    Private _CustomEntityList As CustomEntityList(Of CustomSubEntity)

    ''' <summary>
    ''' True only while the Value setter is inside Field.SetValue; SetLookupFieldValues checks it to
    ''' avoid writing back into the box during the control's own update.
    ''' </summary>
    Private _FieldUpdating As Boolean = False

    Public Sub New()
        InitializeComponent()
    End Sub
    Public Sub New(ByVal Field As Field, ByVal ControlItem As WelvoVia.Designer.Layout.ControlItem, ByVal CustomEntity As CustomSubEntity, ByVal CustomEntityList As CustomEntityList(Of CustomSubEntity))
        MyBase.New(Field, ControlItem, CustomEntity)
        InitializeComponent()

        Me._CustomEntityList = CustomEntityList

        ' txtText is set up with the framework, the entity list, the current entity and the
        ' field's descriptor, but InputControl, sizing and value syncing all use txtTextBox.
        Me.txtText.SetFramework(MetadataManager.ActFwk)
        Me.txtText.BorderStyle = Windows.Forms.BorderStyle.Fixed3D
        Me.txtText.CustomEntityList = CustomEntityList
        Me.txtText.SetPosition(CustomEntity)
        Me.txtText.CustomFieldDescriptor = Field.FieldDescriptor
        ' Fills the box before the change handler is attached below, so the first display does not
        ' depend on a field-change event.
        SetLookupFieldValues()

        'Editing of NumberIDs and ReferenceNos should not be allowed.
        If Not Field Is Nothing Then
            If Not Field.Field Is Nothing Then
                ' Runs after InitializeComponent, because InputControl returns txtTextBox, which
                ' exists only from that point on.
                If Field.Field.AccessType = Act.Framework.MetaData.Column.AccessTypeNum.ReadOnly _
                OrElse Field.Field.AccessType = Act.Framework.MetaData.Column.AccessTypeNum.Registry Then
                    Me.InputControl.Enabled = False
                End If
            End If
        End If

        ' Clicks and mouse moves on the box come through the activator and are passed on to the
        ' base class events by the two handlers.
        Me.CtrlActivator = New CtrlActivator(Me, Me.txtTextBox)
        AddHandler Me.CtrlActivator.Click, AddressOf CtrlActivator_Clicked
        AddHandler Me.CtrlActivator.MouseMove, AddressOf CtrlActivator_MouseMoved

        If Not CustomEntity Is Nothing Then
            AddHandler CustomEntity.Fields.FieldChanged, AddressOf Fields_FieldChanged
        End If


    End Sub

    ''' <summary>
    ''' Handlers are detached before the controls are disposed, so the entity no longer calls into a
    ''' disposed control when a field changes.
    ''' </summary>
    Overrides Sub CleanUp()
        MyBase.CleanUp()

        RemoveHandler Me.CtrlActivator.Click, AddressOf CtrlActivator_Clicked
        RemoveHandler Me.CtrlActivator.MouseMove, AddressOf CtrlActivator_MouseMoved

        If Not CustomEntity Is Nothing Then
            RemoveHandler CustomEntity.Fields.FieldChanged, AddressOf Fields_FieldChanged
        End If

        Me.txtText.Dispose()
        Me.txtTextBox.Dispose()

        Me.CtrlActivator.Dispose()

        Me.lblLabel.Dispose()

    End Sub

    Private Sub CtrlActivator_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        OnClicked(sender, e)
    End Sub
    Private Sub CtrlActivator_MouseMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        OnMouseMoved(sender, e)
    End Sub
    ''' <summary>
    ''' The entity raises this for every field, so only changes whose name matches this control's
    ''' field refresh the box.
    ''' </summary>
    Private Sub Fields_FieldChanged(ByVal fieldname As String)
        If fieldname = Me.Field.Name Then
            SetLookupFieldValues()
        End If
    End Sub

    Public ReadOnly Property CustomEntityList() As CustomEntityList(Of CustomSubEntity)
        Get
            Return _CustomEntityList
        End Get
    End Property
    Public Property FieldUpdating() As Boolean
        Get
            Return _FieldUpdating
        End Get
        Set(ByVal value As Boolean)
            _FieldUpdating = value
        End Set
    End Property
    Public Overrides ReadOnly Property InputControl() As Windows.Forms.Control
        Get
            Return Me.txtTextBox
        End Get
    End Property

    ''' <summary>
    ''' The label and the box sit side by side, e.g. a 100-pixel label and a 200-pixel box give 300.
    ''' </summary>
    Public Overrides ReadOnly Property TotalWidth() As Integer
        Get
            Return Me.lblLabel.Width + Me.txtTextBox.Width
        End Get
    End Property

    ''' <summary>
    ''' Only the box counts, so a label taller than the box is not included in the height.
    ''' </summary>
    Public Overrides ReadOnly Property TotalHeight() As Integer
        Get
            Return Me.txtTextBox.Height
        End Get
    End Property

    Public Overrides Property FieldBackColor() As Drawing.Color
        Get
            Return Me.txtTextBox.BackColor
        End Get
        Set(ByVal value As Drawing.Color)
            If Not Me.txtTextBox Is Nothing Then
                Me.txtTextBox.BackColor = value
            End If
        End Set
    End Property
    Public Overrides ReadOnly Property Label() As Windows.Forms.Control
        Get
            Return Me.lblLabel
        End Get
    End Property

    ''' <summary>
    ''' The getter always returns a string, and "" when either the field or the entity is missing;
    ''' the setter then does nothing.
    ''' </summary>
    Public Property Value() As Object
        Get
            If Not Me.Field Is Nothing AndAlso Not Me.CustomEntity Is Nothing Then
                Return Me.Field.GetValue(Me.CustomEntity).ToString
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As Object)
            If Not Me.Field Is Nothing AndAlso Not Me.CustomEntity Is Nothing Then
                Me.FieldUpdating = True
                Field.SetValue(Me.CustomEntity, value)
                Me.FieldUpdating = False
            End If
        End Set
    End Property

    ''' <summary>
    ''' Writes the box only when its text differs from the stored value, which avoids a needless
    ''' TextChanged round trip into the Value setter.
    ''' </summary>
    Public Sub SetLookupFieldValues()
        If Not Me.CustomEntity Is Nothing Then
            'Set value equal to current linked value in customentity

            If Not Me.txtTextBox.Text = Me.Field.GetValue(Me.CustomEntity) Then
                If Not Me.FieldUpdating Then  ' Don't update if we are currently updating field :)
                    Me.txtTextBox.Text = CStr(Me.Field.GetValue(Me.CustomEntity))
                End If
            End If
        Else
            ' With no entity the box is cleared; the TextChanged that follows reaches the Value
            ' setter, which ignores it because CustomEntity is Nothing.
            Me.txtTextBox.Text = ""
        End If
    End Sub
    Private Sub txtTextBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTextBox.LostFocus
        OnExitField(sender, e)
    End Sub

    Private Sub txtTextBox_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTextBox.Resize
        OnResized(Me.txtTextBox, New EventArgs)
    End Sub

    Private Sub lblLabel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblLabel.MouseDown
        Me.OnClicked(sender, e)
    End Sub

    Private Sub lblLabel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblLabel.MouseMove
        Me.OnMouseMoved(sender, e)
    End Sub

    ''' <summary>
    ''' Every keystroke is written to the entity at once; it is not deferred until the field is
    ''' left.
    ''' </summary>
    Private Sub txtTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTextBox.TextChanged
        Me.Value = Me.txtTextBox.Text
    End Sub
    Public Overrides Sub RefreshValue(ByVal CSE As Act.Framework.CustomEntities.CustomSubEntity)
        MyBase.RefreshValue(CSE)
    End Sub
End Class
