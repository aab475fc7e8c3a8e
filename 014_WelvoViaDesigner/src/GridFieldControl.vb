' Shows a labelled grid of sub-entity records inside a designer field. The constructor points the
' grid at the entity's child records, wraps it in a CtrlActivator, and subscribes to its events.
' Activator, label and grid events are passed on through the base class's OnClicked, OnMouseMoved,
' OnExitField and OnResized. The grid is filled only when ControlItem is assigned, so its data
' depends on that setter running. The row helpers at the end read from the grid or select rows in
' it.
Imports Act.Framework.CustomEntities
Imports System.Windows.Forms


Public Class GridFieldControl
    Inherits BaseFieldControl

#Region " generated variables "
    Private _CustomEntityList As CustomEntityList(Of CustomSubEntity)

#End Region

#Region " constructor methods "
    ''' <summary>
    ''' Passes Nothing for relationship, control item and entity. It sets up no CtrlActivator, no
    ''' handlers and no grid binding.
    ''' </summary>
    Public Sub New()
        MyBase.New(Nothing, Nothing, Nothing)
        'Insert initializers
        InitializeComponent()
    End Sub

    Public Sub New(ByVal Relationship As Relationship, ByVal ControlItem As Designer.Layout.ControlItem, ByVal CustomEntity As Act.Framework.CustomEntities.CustomSubEntity, ByVal CustomEntityList As CustomEntityList(Of CustomSubEntity))
        MyBase.New(Relationship, ControlItem, CustomEntity)
        'Insert initializers
        InitializeComponent()
        _CustomEntityList = CustomEntityList

        ' Relationship is dereferenced here, so this constructor needs a non-Nothing relationship.
        lblLabel.Text = Relationship.ChildTableName

        ' Only when the MoreThanOneTable feature is present is the grid bound to show child
        ' records of CustomEntity through Relationship. Otherwise the grid keeps its default
        ' settings.
        If MetadataManager.ContainsFeature(Globals.Features.MoreThanOneTable) Then
            grdData.ShowType = CSEDataGrid.ShowTypes.ChildRecords
            grdData.Relationship = Relationship
            grdData.ParentRecord = CustomEntity
        End If

        ' The activator wraps the grid, and its Click and MouseMove events are relayed through the
        ' handlers added below.
        CtrlActivator = New CtrlActivator(Me, grdData)
        AddHandler grdData.SubEntityFormClosed, AddressOf grdData_SubEntityFormClosed
        AddHandler CtrlActivator.Click, AddressOf CtrlActivator_Clicked
        AddHandler CtrlActivator.MouseMove, AddressOf CtrlActivator_MouseMoved

    End Sub

#End Region

#Region " Overrides "
    ''' <summary>
    ''' After the base cleanup, detaches the two activator handlers that the parameterised
    ''' constructor attached.
    ''' </summary>
    Public Overrides Sub CleanUp()
        MyBase.CleanUp()
        RemoveHandler CtrlActivator.Click, AddressOf CtrlActivator_Clicked
        RemoveHandler CtrlActivator.MouseMove, AddressOf CtrlActivator_MouseMoved
    End Sub

    Public Overrides Property ControlItem() As Designer.Layout.ControlItem
        Get
            Return MyBase.ControlItem
        End Get
        Set(ByVal value As Designer.Layout.ControlItem)
            MyBase.ControlItem = value
            ' The value and its Screen must not be Nothing. The metadata manager is set before
            ' UpdateGrid so that the refill uses the new screen's metadata.
            grdData.MetadataManager = value.Screen.MetadataManager

            'fill in the grid
            grdData.UpdateGrid()

        End Set
    End Property

#End Region

#Region " Event Bubblers "

    Private Sub CtrlActivator_Clicked(ByVal sender As Object, ByVal e As EventArgs)
        Me.OnClicked(sender, e)
    End Sub

    Private Sub CtrlActivator_MouseMoved(ByVal sender As Object, ByVal e As MouseEventArgs)
        Me.OnMouseMoved(sender, e)
    End Sub

    Private Sub grdData_SubEntityFormClosed(ByVal sender As Object, ByVal e As SubEntityFormClosedEventArgs)
        ' Only a close reason equal to the string "OK" raises exit-field, with the grid as sender.
        ' Any other reason is ignored.
        If e.CloseReason = "OK" Then Me.OnExitField(Me.grdData, New EventArgs)
    End Sub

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
            Return grdData
        End Get
    End Property

    ''' <summary>
    ''' Label and grid are measured side by side, so a 100-pixel label and a 300-pixel grid give
    ''' 400.
    ''' </summary>
    Public Overloads Overrides ReadOnly Property TotalWidth() As Integer
        Get
            Return lblLabel.Width + grdData.Width
        End Get
    End Property
    ''' <summary>
    ''' The height comes from the grid alone, and the label's height is not counted.
    ''' </summary>
    Public Overloads Overrides ReadOnly Property TotalHeight() As Integer
        Get
            Return grdData.Height
        End Get
    End Property
    Public Overrides Property FieldBackColor() As System.Drawing.Color
        Get
            Return grdData.BackColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            ' Skips the assignment when the grid has not been created yet.
            If Not grdData Is Nothing Then
                grdData.BackColor = value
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

    Private Sub grdData_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdData.Resize
        Me.OnResized(Me.grdData, New EventArgs)
    End Sub

    Private Sub lblLabel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblLabel.MouseDown
        Me.OnClicked(sender, e)
    End Sub

    Private Sub lblLabel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblLabel.MouseMove
        Me.OnMouseMoved(sender, e)
    End Sub

#End Region


    Public Function GetSelectedRowValues() As List(Of Act.Framework.MutableEntities.MutableEntity)
        Return grdData.GetSelectedRowValues()
    End Function

    Public Function GetAllRowValues() As List(Of Act.Framework.MutableEntities.MutableEntity)
        Return grdData.GetAllRowValues()
    End Function

    Public Function GetSelectedRows() As List(Of Infragistics.Win.UltraWinGrid.UltraGridRow)
        Return grdData.GetSelectedRows
    End Function

    Public Function GetAllRows() As List(Of Infragistics.Win.UltraWinGrid.UltraGridRow)
        Return grdData.GetAllRows
    End Function

    ''' <summary>
    ''' Compares IDs as strings and selects every row whose entity matches, so duplicate IDs are all
    ''' selected. Rows that were already selected are not cleared. A Nothing argument raises a
    ''' NullReferenceException when its ID is read.
    ''' </summary>
    Public Sub SetSelectedRow(ByVal ListObject As Act.Framework.MutableEntities.MutableEntity)
        For Each irow As Infragistics.Win.UltraWinGrid.UltraGridRow In GetAllRows()
            If CType(irow.ListObject, Act.Framework.MutableEntities.MutableEntity).ID.ToString = ListObject.ID.ToString Then
                irow.Selected = True
            End If
        Next
    End Sub

End Class
