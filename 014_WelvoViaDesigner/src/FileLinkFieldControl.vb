Imports System.Windows.Forms
Imports Act.Framework.CustomEntities

Public Class FileLinkFieldControl
    Inherits BaseFieldControl

#Region " compiler generated variables "
    ''' <summary>
    ''' Holds the list passed to the full constructor; the same list is handed to txtText and
    ''' exposed unchanged through the CustomEntityList property.
    ''' </summary>
    Private _CustomEntityList As CustomEntityList(Of CustomSubEntity)
#End Region

#Region "constructor methods"
    Public Sub New()
        ' Without a field or entity, Value reads as an empty string and ignores writes.
        MyBase.New(Nothing, Nothing, Nothing)
        'Insert initializers
        InitializeComponent()
    End Sub

    Public Sub New(ByVal Field As Field, ByVal ControlItem As Designer.Layout.ControlItem, ByVal CustomEntity As Act.Framework.CustomEntities.CustomSubEntity, ByVal CustomEntityList As CustomEntityList(Of CustomSubEntity))
        ' InitializeComponent must run before any txtText member is touched below, since it
        ' creates the child controls.
        MyBase.New(Field, ControlItem, CustomEntity)
        'Insert initializers
        InitializeComponent()
        _CustomEntityList = CustomEntityList
        txtText.SetFramework(MetadataManager.ActFwk)
        txtText.BorderStyle = BorderStyle.Fixed3D

        txtText.CustomEntityList = CustomEntityList
        txtText.SetPosition(CustomEntity)
        If Not field Is Nothing Then txtText.CustomFieldDescriptor = field.FieldDescriptor
        If Not field Is Nothing AndAlso Not field.Field Is Nothing Then
            ' Disabling InputControl disables txtText, which raises EnabledChanged; the handler
            ' below then disables btnExtra as well.
            If field.Field.AccessType = 0 OrElse field.Field.AccessType = 1 Then 'either disabled or read only
                InputControl.Enabled = False
            End If
        End If
        ' Each handler added here is removed in CleanUp; keep the two lists in step.
        CtrlActivator = New CtrlActivator(Me, txtText)
        AddHandler txtText.ILostFocus, AddressOf txtText_ILostFocus
        AddHandler CtrlActivator.Click, AddressOf CtrlActivator_Clicked
        AddHandler CtrlActivator.MouseMove, AddressOf CtrlActivator_MouseMoved
    End Sub

#End Region

#Region "Overrides"
    ''' <summary>
    ''' The base cleanup runs first, then the three handlers attached in the constructor are
    ''' detached; handlers wired with a Handles clause are not listed here.
    ''' </summary>
    Public Overrides Sub CleanUp()
        MyBase.CleanUp()
        RemoveHandler txtText.ILostFocus, AddressOf txtText_ILostFocus
        RemoveHandler CtrlActivator.Click, AddressOf CtrlActivator_Clicked
        RemoveHandler CtrlActivator.MouseMove, AddressOf CtrlActivator_MouseMoved
    End Sub
#End Region

#Region "event bubblers"
    ''' <summary>
    ''' Clicks and mouse moves caught by the activator are forwarded through the base raisers with
    ''' the original sender kept, so the field reports them as its own.
    ''' </summary>
    Private Sub CtrlActivator_Clicked(ByVal sender As Object, ByVal e As EventArgs)
        Me.OnClicked(sender, e)
    End Sub
    Private Sub CtrlActivator_MouseMoved(ByVal sender As Object, ByVal e As MouseEventArgs)
        Me.OnMouseMoved(sender, e)
    End Sub
    ''' <summary>
    ''' Leaving the text box counts as leaving the whole field.
    ''' </summary>
    Private Sub txtText_ILostFocus(ByVal sender As Object, ByVal e As EventArgs)
        OnExitField(sender, e)
    End Sub
#End Region

#Region "Properties"
    Public ReadOnly Property CustomEntityList() As CustomEntityList(Of CustomSubEntity)
        Get
            Return _CustomEntityList
        End Get
    End Property

    Public Overrides ReadOnly Property InputControl() As System.Windows.Forms.Control
        Get
            Return txtText
        End Get
    End Property

    ''' <summary>
    ''' The getter hands back the stored value's string form, while the setter passes the object
    ''' through to Field.SetValue unchanged.
    ''' </summary>
    Public Property Value() As Object
        Get
            'Convert the value to a string
            If Not Field Is Nothing AndAlso Not Me.CustomEntity Is Nothing Then
                Return (Field.GetValue(Me.CustomEntity).ToString)
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As Object)
            If Not Field Is Nothing AndAlso Not Me.CustomEntity Is Nothing Then
                Field.SetValue(Me.CustomEntity, value)
            End If
        End Set
    End Property

    Public Overloads Overrides ReadOnly Property TotalWidth() As Integer
        Get
            ' The three parts are docked left side by side, so their widths add up, e.g. 50 + 45 +
            ' 25 = 120 at the designer sizes.
            Return lblLabel.Width + txtText.Width + btnExtra.Width
        End Get
    End Property
    ''' <summary>
    ''' Only the text box sets the height; the label and button do not affect it.
    ''' </summary>
    Public Overloads Overrides ReadOnly Property TotalHeight() As Integer
        Get
            Return txtText.Height
        End Get
    End Property
    Public Overrides Property FieldBackColor() As System.Drawing.Color
        Get
            Return txtText.BackColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            ' The setter checks for a missing txtText before writing, while the getter reads it
            ' directly.
            If Not txtText Is Nothing Then
                txtText.BackColor = value
            End If

        End Set
    End Property

    Public Overrides ReadOnly Property Label() As System.Windows.Forms.Control
        Get
            Return lblLabel
        End Get
    End Property

#End Region

#Region "Event Handlers"

    ''' <summary>
    ''' Disabling the input for a disabled or read-only field also disables the browse button, so
    ''' the value cannot be changed through the dialog either.
    ''' </summary>
    Private Sub txtText_EnabledChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtText.EnabledChanged
        btnExtra.Enabled = txtText.Enabled
    End Sub

    ''' <summary>
    ''' A text box resize is reported as a resize of this control, with txtText as the sender.
    ''' </summary>
    Private Sub txtText_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtText.Resize
        Me.OnResized(Me.txtText, New EventArgs)
    End Sub

    ''' <summary>
    ''' A mouse press on the label is raised as a click on the field, like a click through the
    ''' activator.
    ''' </summary>
    Private Sub lblLabel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblLabel.MouseDown
        Me.OnClicked(sender, e)
    End Sub

    Private Sub lblLabel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblLabel.MouseMove
        Me.OnMouseMoved(sender, e)
    End Sub

#End Region


    Private Sub btnExtra_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExtra.Click
        Using oFileDialog As New System.Windows.Forms.OpenFileDialog
        'check the folder..
        Dim sFolder As String = ""
        Try
            sFolder = System.IO.Path.GetDirectoryName(txtText.TextBox.Text.Substring(7))
            ' A folder that no longer exists is treated the same as no folder, so the dialog opens
            ' at the default location.
            If Not System.IO.Directory.Exists(sFolder) Then
                sFolder = ""
            End If
        Catch ex As Exception
        End Try
        If sFolder = "" Then
            ' With no usable folder from the current text, the dialog starts at the My Computer
            ' special folder.
            oFileDialog.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.MyComputer)
        Else
            oFileDialog.InitialDirectory = sFolder
        End If
        ' The single filter entry lets any file type be picked.
        oFileDialog.Filter = "(*.*)|*.*"
        If oFileDialog.ShowDialog = DialogResult.OK Then
            ' The text box is written directly so the chosen path shows even when the Value write
            ' below does nothing.
            Me.txtText.TextBoxBase.Text = "file://" & oFileDialog.FileName
            ' The value is stored only when both Field and CustomEntity are set; otherwise only
            ' the shown text changes.
            Me.Value = "file://" & oFileDialog.FileName

        End If
        End Using
    End Sub

''' <summary>
''' Refreshing adds nothing of its own; the base class handles reloading from the given entity.
''' </summary>
Public Overrides Sub RefreshValue(ByVal CSE As CustomSubEntity)
    MyBase.RefreshValue(CSE)
End Sub

End Class
