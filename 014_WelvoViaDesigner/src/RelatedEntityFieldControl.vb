''' <summary>
''' Shows a related entity's field value read-only beside a label, as a field on a layout. The
''' constructor reads the value from the given sub-entity into a text box that is kept disabled. It
''' also wires a CtrlActivator over that text box. The activator's clicks and mouse moves, together
''' with the label's, are forwarded through the base OnClicked and OnMouseMoved. Size and colour
''' queries from the base class are answered from the label and the text box, and CleanUp undoes the
''' activator wiring set up in the constructor.
''' </summary>
Public Class RelatedEntityFieldControl
    Inherits BaseFieldControl


#Region " Constructor "
    Public Sub New()
        MyBase.New(Nothing, Nothing, Nothing)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
    Public Sub New(ByVal Field As Field, ByVal ControlItem As Layout.ControlItem, ByVal CustomEntity As Act.Framework.CustomEntities.CustomSubEntity, ByVal CustomEntityList As Act.Framework.CustomEntities.CustomEntityList(Of Act.Framework.CustomEntities.CustomSubEntity))
        MyBase.New(Field, ControlItem, CustomEntity)

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Kept only for the CustomEntityList property; nothing else in this class reads it.
        Me._CustomEntityList = CustomEntityList

        Me.txtText.BorderStyle = Windows.Forms.BorderStyle.Fixed3D
        ' A value of Nothing leaves the text box empty instead of showing anything.
        Dim obj As Object = Field.GetValue(CustomEntity)
        If Not obj Is Nothing Then
            Me.txtText.Text = obj.ToString()
        End If
        ' Disabled so the value can't be edited here; txtText_EnabledChanged turns it back off if
        ' anything re-enables it.
        Me.txtText.Enabled = False

        ' Fields whose metadata access type is AddOnly or ReadOnly also have their input control
        ' disabled, through the overridable InputControl, which here is the same text box.
        If Not Field Is Nothing AndAlso Not Field.Field Is Nothing AndAlso _
            (Field.Field.AccessType = Act.Framework.MetaData.Column.AccessTypeNum.AddOnly OrElse Field.Field.AccessType = Act.Framework.MetaData.Column.AccessTypeNum.ReadOnly) Then
            Me.InputControl.Enabled = False
        End If

        ' The activator takes input on the text box and raises Click and MouseMove, which the
        ' handlers below relay to the base class.
        Me.CtrlActivator = New CtrlActivator(Me, txtText)
        AddHandler Me.CtrlActivator.Click, AddressOf CtrlActivator_Clicked
        AddHandler Me.CtrlActivator.MouseMove, AddressOf Me.CtrlActivator_MouseMoved
    End Sub

#End Region

#Region " CtrlActivator "

    Public Overrides Sub CleanUp()
        MyBase.CleanUp()
        ' Removes exactly the handlers added in the constructor, so the activator stops calling
        ' back into this control.
        RemoveHandler Me.CtrlActivator.Click, AddressOf Me.CtrlActivator_Clicked
        RemoveHandler Me.CtrlActivator.MouseMove, AddressOf Me.CtrlActivator_MouseMoved
    End Sub

    Private Sub CtrlActivator_Clicked(ByVal sender As Object, ByVal e As EventArgs)
        Me.OnClicked(sender, e)
    End Sub

    Private Sub CtrlActivator_MouseMoved(ByVal sender As Object, ByVal e As MouseEventArgs)
        Me.OnMouseMoved(sender, e)
    End Sub
#End Region

#Region " Properties "

    Public ReadOnly Property CustomEntityList() As Act.Framework.CustomEntities.CustomEntityList(Of Act.Framework.CustomEntities.CustomSubEntity)
        Get
            Return Me._CustomEntityList
        End Get
    End Property

    Public Overrides ReadOnly Property InputControl() As System.Windows.Forms.Control
        Get
            Return Me.txtText
        End Get
    End Property
    Public Overrides ReadOnly Property TotalWidth() As Integer
        Get
            ' Label width plus text box width, with 50 more when HasError is set; a 100 wide label
            ' and a 150 wide box with an error give 300.
            Return lblLabel.Width + txtText.Width + IIf(Me.HasError, 50, 0)
        End Get
    End Property
    Public Overrides ReadOnly Property TotalHeight() As Integer
        Get
            Return txtText.Height
        End Get
    End Property

    Public Overrides Property FieldBackColor() As System.Drawing.Color
        Get
            Return Me.txtText.BackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If Not Me.txtText Is Nothing Then
                Me.txtText.BackColor = Value
            End If
        End Set
    End Property
    Public Overrides ReadOnly Property Label() As System.Windows.Forms.Control
        Get
            Return Me.lblLabel
        End Get
    End Property
#End Region

#Region " Event Handlers "

    Private Sub txtText_EnabledChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtText.EnabledChanged
        ' Any change to Enabled is reverted, so the text box stays disabled whatever sets it;
        ' assigning False when it is already False raises no further event.
        Me.txtText.Enabled = False
    End Sub
    Private Sub txtText_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles txtText.Resize
        ' Reports the text box as the sender, so the base resize notification refers to the value
        ' box rather than the whole control.
        Me.OnResized(Me.txtText, New EventArgs)
    End Sub

    Private Sub lblLabel_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles lblLabel.MouseDown
        ' Pressing the label counts as a click, matching the activator's click on the text box.
        Me.OnClicked(sender, e)
    End Sub

    Private Sub lblLabel_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles lblLabel.MouseMove
        Me.OnMouseMoved(sender, e)
    End Sub



#End Region

#Region " RefreshValue "
    Public Overrides Sub RefreshValue(ByVal CSE As Act.Framework.CustomEntities.CustomSubEntity)
        MyBase.RefreshValue(CSE)
        Me.txtText.Text = Me.Field.GetValue(Me.CustomEntity)
    End Sub
#End Region

#Region " Declarations "
    Private _CustomEntityList As Act.Framework.CustomEntities.CustomEntityList(Of Act.Framework.CustomEntities.CustomSubEntity)
#End Region

End Class
