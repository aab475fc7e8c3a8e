''' <summary>
''' Shows a fixed text on a layout, with the label serving as both the Label and the InputControl.
''' The text constructor sets the label text, keeps the layout ControlItem and sets a minimum size.
''' It also wires a CtrlActivator over the label, whose clicks and mouse moves reach the base
''' OnClicked and OnMouseMoved, and CleanUp removes those handlers.
''' </summary>
Public Class StaticTextFieldControl
    Inherits BaseFieldControl

    Public Sub New()
        MyBase.New(Nothing, Nothing, Nothing)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
    Public Sub New(ByVal Text As String, ByVal ControlItem As Layout.ControlItem)
        MyBase.New(Nothing, Nothing, Nothing)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.lblLabel.Text = Text
        ' The base was built with Nothing for its ControlItem, so the item is assigned here after
        ' construction.
        Me.ControlItem = ControlItem

        ' Keeps the control at least 10 wide and 18 tall, even when the text is empty.
        Me.MinimumSize = New System.Drawing.Size(10, 18)

        Me.CtrlActivator = New CtrlActivator(Me, lblLabel)
        AddHandler Me.CtrlActivator.Click, AddressOf CtrlActivator_Clicked
        AddHandler Me.CtrlActivator.MouseMove, AddressOf Me.CtrlActivator_MouseMoved
    End Sub

#Region " Control Activator "

    Public Overrides Sub CleanUp()
        MyBase.CleanUp()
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

    Public Overrides ReadOnly Property Label() As System.Windows.Forms.Control
        Get
            Return Me.lblLabel
        End Get
    End Property

    Public Overrides Property LabelWidth() As Integer
        Get
            If Not Me.Label Is Nothing Then
                Return Me.Label.Width
            Else
                ' Without a label, the width falls back to 100.
                Return 100
            End If
        End Get
        Set(ByVal Value As Integer)
            ' Assignments are ignored when there is no label, so reads keep returning 100.
            If Not Me.Label Is Nothing Then
                Me.Label.Width = Value
            End If
        End Set
    End Property

    Public Overrides ReadOnly Property InputControl() As System.Windows.Forms.Control
        Get
            Return Me.lblLabel
        End Get
    End Property
    Public Overrides ReadOnly Property TotalWidth() As Integer
        Get
            ' Width and height come from the label alone, because it is also the input control.
            Return Me.lblLabel.Width
        End Get
    End Property
    Public Overrides ReadOnly Property TotalHeight() As Integer
        Get
            Return Me.lblLabel.Height
        End Get
    End Property

    Public Overrides Property FieldBackColor() As System.Drawing.Color
        Get
            Return Me.lblLabel.BackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If Not Me.lblLabel Is Nothing Then
                Me.lblLabel.BackColor = Value
            End If
        End Set
    End Property
#End Region

    Private Sub picPicture_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblLabel.Resize
        ' Despite its name, this handles the label's Resize and reports the label as the sender.
        Me.OnResized(Me.lblLabel, New System.EventArgs)
    End Sub
End Class
