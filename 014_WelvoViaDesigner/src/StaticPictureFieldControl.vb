''' <summary>
''' Shows a fixed image on a layout with no field or entity behind it, since the base is built with
''' Nothing for all three arguments. The image constructor sets the picture and takes a minimum size
''' from it. It also wires a CtrlActivator over the picture box, whose Click and MouseMove are
''' forwarded to the base OnClicked and OnMouseMoved, and CleanUp removes that wiring.
''' </summary>
Public Class StaticPictureFieldControl
    Inherits BaseFieldControl

    ''' <summary>Constructs the StaticPictureFieldControl</summary>
    Public Sub New()
        MyBase.New(Nothing, Nothing, Nothing)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
    Public Sub New(ByVal Image As Drawing.Image)
        MyBase.New(Nothing, Nothing, Nothing)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.picPicture.Image = Image
        ' The control can't shrink below the image: a 64 x 48 image gives a minimum size of 64 x
        ' 48. Image must not be Nothing here, because its Width is read.
        Me.MinimumSize = New System.Drawing.Size(Image.Width, Image.Height)

        Me.CtrlActivator = New CtrlActivator(Me, picPicture)
        AddHandler Me.CtrlActivator.Click, AddressOf CtrlActivator_Clicked
        AddHandler Me.CtrlActivator.MouseMove, AddressOf Me.CtrlActivator_MouseMoved
    End Sub

#Region " CtrlActivator "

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

    Public Property Image() As System.Drawing.Image
        Get
            Return picPicture.Image()
        End Get
        Set(ByVal Value As System.Drawing.Image)
            ' Changing the image later leaves MinimumSize at the size taken from the constructor's
            ' image.
            Me.picPicture.Image = Value
        End Set
    End Property

    Public Overrides ReadOnly Property InputControl() As System.Windows.Forms.Control
        Get
            Return Me.picPicture
        End Get
    End Property
    Public Overrides ReadOnly Property TotalWidth() As Integer
        Get
            ' There is no label, so the width is just the picture box's width.
            Return Me.picPicture.Width
        End Get
    End Property
    Public Overrides ReadOnly Property TotalHeight() As Integer
        Get
            Return Me.picPicture.Height
        End Get
    End Property

    Public Overrides Property FieldBackColor() As System.Drawing.Color
        Get
            Return Me.picPicture.BackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If Not Me.picPicture Is Nothing Then
                Me.picPicture.BackColor = Value
            End If
        End Set
    End Property
#End Region

    Private Sub picPicture_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles picPicture.Resize
        ' Passes the picture box as sender, so the base resize notification refers to the visible
        ' image.
        Me.OnResized(Me.picPicture, New System.EventArgs)
    End Sub
End Class
