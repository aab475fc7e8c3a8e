''' <summary>
''' One field of a record on a screen (SubEntityForm): its label and input control. The field
''' controls (text box, memo, lookup, grid, picture...) derive from it; ACTFieldControl holds one.
''' </summary>
Public Class BaseFieldControl
    Inherits UserControl

    ''' <summary>The kinds of record a lookup field points at.</summary>
    Public Enum FieldTypes
        ''' <summary>
        ''' Lookup is the enum's zero value, so FieldType stays Lookup unless the constructor
        ''' matches one of the five record data types; grids built from a relationship and fields of
        ''' any other data type keep it.
        ''' </summary>
        Lookup
        Contact
        Company
        Group
        Opportunity
        Activity
    End Enum

    ''' <summary>
    ''' These events are raised only through the protected On... methods below, which let derived
    ''' field controls report their own inner controls' activity.
    ''' </summary>
    Public Event Clicked(ByVal sender As Object, ByVal e As EventArgs)
    Public Event MouseMoved(ByVal sender As Object, ByVal e As MouseEventArgs)
    Public Event Resized(ByVal sender As Object, ByVal e As EventArgs)
    Public Event ExitField(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' The constructor writes this field directly, so an override of the ControlItem setter does
    ''' not run during construction.
    ''' </summary>
    Private _ControlItem As Layout.ControlItem
    ''' <summary>
    ''' There is one provider per field control; HasError checks only the message on InputControl.
    ''' </summary>
    Private ReadOnly ErrorProvider As New ErrorProvider

    ''' <summary>
    ''' With this constructor Field and Relationship stay Nothing, so MetadataManager returns
    ''' Nothing until one is set.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>A control of a field, or (the grid) of a relationship: FieldOrRelationship is either.</summary>
    Public Sub New(ByVal FieldOrRelationship As Object, ByVal ControlItem As Layout.ControlItem, ByVal CustomEntity As Act.Framework.CustomEntities.CustomSubEntity)
        ' TryCast yields Nothing for the wrong type, so passing a Field sets only Field and
        ' passing a Relationship sets only Relationship.
        Me.Field = TryCast(FieldOrRelationship, Field)
        Me.Relationship = TryCast(FieldOrRelationship, Relationship)
        _ControlItem = ControlItem
        Me.CustomEntity = CustomEntity
        If Field Is Nothing Then Return
        ' Character, Memo and other data types match no case, so FieldType keeps its default of
        ' Lookup.
        Select Case Field.ACTFieldType
            Case MetaDataManager.FieldDataTypes.Contact : FieldType = FieldTypes.Contact
            Case MetaDataManager.FieldDataTypes.Company : FieldType = FieldTypes.Company
            Case MetaDataManager.FieldDataTypes.Group : FieldType = FieldTypes.Group
            Case MetaDataManager.FieldDataTypes.Opportunity : FieldType = FieldTypes.Opportunity
            Case MetaDataManager.FieldDataTypes.Activity : FieldType = FieldTypes.Activity
        End Select
    End Sub

    Public Property Field As Field
    Public Property Relationship As Relationship
    Public Property CustomEntity As Act.Framework.CustomEntities.CustomSubEntity
    Public Property CtrlActivator As CtrlActivator
    Public Property FieldType As FieldTypes

    Public Overridable Property ControlItem As Layout.ControlItem
        Get
            Return _ControlItem
        End Get
        Set(ByVal value As Layout.ControlItem)
            _ControlItem = value
        End Set
    End Property

    ''' <summary>The metadata manager of the field's (or the relationship's) table.</summary>
    Public ReadOnly Property MetadataManager As MetaDataManager
        Get
            ' A field takes priority over a relationship, and the field's custom table takes
            ' priority over its entity.
            If Field Is Nothing Then Return If(Relationship Is Nothing, Nothing, Relationship.MetadataManager)
            If Field.CustomTable IsNot Nothing Then Return Field.CustomTable.ATM.MetadataManager
            Return Field.Entity.ATM.MetadataManager
        End Get
    End Property

    Public ReadOnly Property HasError As Boolean
        Get
            ' A message set on some other control through SetError does not count here.
            Return InputControl IsNot Nothing AndAlso ErrorProvider.GetError(InputControl) <> ""
        End Get
    End Property

    ''' <summary>
    ''' The base returns Nothing, so LabelWidth reads 0 and ignores writes until a derived class
    ''' supplies a label.
    ''' </summary>
    Public Overridable ReadOnly Property Label As Control
    Public Overridable Property LabelWidth As Integer
        Get
            Return If(Label Is Nothing, 0, Label.Width)
        End Get
        Set(ByVal value As Integer)
            If Label IsNot Nothing Then Label.Width = value
        End Set
    End Property
    ''' <summary>
    ''' In the base these return Nothing, 0 or the default colour; derived controls are expected to
    ''' supply them.
    ''' </summary>
    Public Overridable ReadOnly Property InputControl As Control
    Public Overridable ReadOnly Property TotalWidth As Integer
    Public Overridable ReadOnly Property TotalHeight As Integer
    Public Overridable Property FieldBackColor As Color

    ''' <summary>Shows the field's value of another record.</summary>
    Public Overridable Sub RefreshValue(ByVal CustomEntity As Act.Framework.CustomEntities.CustomSubEntity)
        ' The base only stores the record; derived controls load and show its value.
        Me.CustomEntity = CustomEntity
    End Sub

    ''' <summary>Checks the value typed; SetError marks a wrong one.</summary>
    Public Overridable Sub ValidateMe()
    End Sub

    Public Overridable Sub CleanUp()
        If CtrlActivator IsNot Nothing Then CtrlActivator.Dispose()
    End Sub

    Public Sub SetError(ByVal Control As Control, ByVal Message As String)
        ErrorProvider.SetError(Control, Message)
        ' Resized is raised so the screen can lay the field out again once the error icon appears.
        OnResized(Control, EventArgs.Empty)
    End Sub

    Public Sub ClearError()
        If InputControl IsNot Nothing Then ErrorProvider.SetError(InputControl, "")
        ' This is raised even when there is no InputControl, and the sender is then Nothing.
        OnResized(InputControl, EventArgs.Empty)
    End Sub

    Protected Sub OnClicked(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent Clicked(sender, e)
    End Sub

    Protected Sub OnMouseMoved(ByVal sender As Object, ByVal e As MouseEventArgs)
        RaiseEvent MouseMoved(sender, e)
    End Sub

    Protected Sub OnResized(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent Resized(sender, e)
    End Sub

    Protected Sub OnExitField(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent ExitField(sender, e)
    End Sub
End Class
