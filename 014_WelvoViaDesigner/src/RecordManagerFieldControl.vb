' Shows a field of a custom sub-entity through a record-manager combo box with a label. The
' constructor binds the combo to the metadata manager, the entity list and the current entity.
' After that, clicks, mouse moves, resizes and selection changes are passed on to the base class
' events. No value is read or written here; the combo handles the data itself, and this class only
' reports when the user has picked a value.
Option Explicit On 

Imports Act.Framework
Imports Act.Framework.ComponentModel
Imports Act.Framework.CustomEntities
Imports Act.Framework.ComponentModel.Core

Public Class RecordManagerFieldControl
    Inherits WelvoVia.Designer.BaseFieldControl

    ''' <summary>
    ''' The list given to the combo, exposed read-only through CustomEntityList.
    ''' </summary>
    Private _CustomEntityList As CustomEntityList(Of CustomSubEntity)

    Public Sub New()
        InitializeComponent()
    End Sub
    Public Sub New(ByVal Field As Field, ByVal ControlItem As WelvoVia.Designer.Layout.ControlItem, ByVal CustomEntity As CustomSubEntity, ByVal CustomEntityList As CustomEntityList(Of CustomSubEntity))
        MyBase.New(Field, ControlItem, CustomEntity)

        InitializeComponent()

        Me._CustomEntityList = CustomEntityList

        ' The label text comes from the field's display name.
        Me.lblLabel.Text = Field.DisplayName
        'set control properties
        Me.cboRecordManager.MetadataManager = MetadataManager
        Me.cboRecordManager.CustomEntityList = CustomEntityList 'This is needed for Checklists
        Me.cboRecordManager.SetPosition(CustomEntity)

        ' Clicks and mouse moves on the combo come through the activator and are passed on by the
        ' two handlers below.
        Me.CtrlActivator = New CtrlActivator(Me, Me.cboRecordManager)
        AddHandler Me.CtrlActivator.Click, AddressOf CtrlActivator_Clicked
        AddHandler Me.CtrlActivator.MouseMove, AddressOf CtrlActivator_MouseMoved

    End Sub

    ''' <summary>
    ''' Only the activator handlers are detached here; the combo and label are not disposed in this
    ''' method.
    ''' </summary>
    Overrides Sub CleanUp()
        MyBase.CleanUp()

        RemoveHandler Me.CtrlActivator.Click, AddressOf CtrlActivator_Clicked
        RemoveHandler Me.CtrlActivator.MouseMove, AddressOf CtrlActivator_MouseMoved
    End Sub
    Private Sub CtrlActivator_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        OnClicked(sender, e)
    End Sub
    Private Sub CtrlActivator_MouseMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        OnMouseMoved(sender, e)
    End Sub
    Public ReadOnly Property CustomEntityList() As CustomEntityList(Of CustomSubEntity)
        Get
            Return _CustomEntityList
        End Get
    End Property
    Public Overrides ReadOnly Property InputControl() As Windows.Forms.Control
        Get
            Return Me.cboRecordManager
        End Get
    End Property


    ''' <summary>
    ''' Label width plus combo width, e.g. 80 + 150 = 230 pixels.
    ''' </summary>
    Public Overrides ReadOnly Property TotalWidth() As Integer
        Get
            Return Me.lblLabel.Width + Me.cboRecordManager.Width
        End Get
    End Property

    Public Overrides ReadOnly Property TotalHeight() As Integer
        Get
            Return Me.cboRecordManager.Height
        End Get
    End Property

    Public Overrides Property FieldBackColor() As Drawing.Color
        Get
            Return Me.cboRecordManager.BackColor
        End Get
        Set(ByVal value As Drawing.Color)
            If Not Me.cboRecordManager Is Nothing Then
                Me.cboRecordManager.BackColor = value
            End If
        End Set
    End Property

    Public Overrides ReadOnly Property Label() As Windows.Forms.Control
        Get
            Return Me.lblLabel
        End Get
    End Property

    ''' <summary>
    ''' Despite its name, this handles the combo's Resize and reports the combo as the resized
    ''' control.
    ''' </summary>
    Private Sub grdData_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboRecordManager.Resize
        OnResized(Me.cboRecordManager, New EventArgs)
    End Sub

    Private Sub lblLabel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblLabel.MouseDown
        Me.OnClicked(sender, e)
    End Sub

    Private Sub lblLabel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblLabel.MouseMove
        Me.OnMouseMoved(sender, e)
    End Sub

    ''' <summary>
    ''' Each change of selection is reported as leaving the field, so the selection counts as
    ''' committed at once rather than when focus is lost.
    ''' </summary>
    Private Sub cboRecordManager_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboRecordManager.SelectedValueChanged
        OnExitField(sender, e)
    End Sub
End Class
