' Shows one field of a custom sub-entity as a label and text input, forwarding its clicks, mouse
' moves, resizes and focus loss to the base field control. The full constructor wires the
' framework, entity list, record position and field descriptor into txtText, and subscribes to the
' entity's FieldChanged so the text follows outside edits. CleanUp detaches those same handlers
' and disposes txtText, so it belongs at the end of the control's use. ValidateMe runs on
' Validating, clears the old error, then checks blank, integer, date and dropdown-list rules. It
' stops at the first error it sets.
Imports Act.Framework.CustomEntities
Imports Act.Framework.MetaData

Public Class TextBoxFieldControl

#Region "Control Instance Variables"
    Dim _CustomEntityList As CustomEntityList(Of CustomSubEntity)
#End Region

#Region "Constructors"

    ''' <summary>
    ''' Passes Nothing to the base and skips all txtText wiring and handler setup.
    ''' </summary>
    Public Sub New()
        MyBase.New(Nothing, Nothing, Nothing)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Public Sub New(ByVal Field As Field, ByVal ControlItem As Layout.ControlItem, ByVal CustomEntity As CustomSubEntity, ByVal CustomEntityList As CustomEntityList(Of CustomSubEntity))
        MyBase.New(Field, ControlItem, CustomEntity)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Kept only to be returned by the CustomEntityList property.
        _CustomEntityList = CustomEntityList
        'Add any initialization after the InitializeComponent() call.

        txtText.SetFramework(MetadataManager.ActFwk)
        txtText.BorderStyle = BorderStyle.Fixed3D
        txtText.CustomEntityList = CustomEntityList
        txtText.SetPosition(CustomEntity)

        txtText.CustomFieldDescriptor = Field.FieldDescriptor

        ' Fields with System or SystemLookup access are shown read-only by disabling the input.
        If Field IsNot Nothing AndAlso Field.Field IsNot Nothing AndAlso _
        (Field.Field.AccessType = Column.AccessTypeNum.System OrElse _
        Field.Field.AccessType = Column.AccessTypeNum.SystemLookup) Then
            InputControl.Enabled = False
        End If
        ' The activator wraps txtText; its Click and MouseMove are forwarded to the base just like
        ' the label's.
        CtrlActivator = New CtrlActivator(Me, txtText)
        AddHandler txtText.iLostFocus, AddressOf txtText_ILostFocus
        AddHandler CtrlActivator.Click, AddressOf CtrlActivator_Clicked
        AddHandler CtrlActivator.MouseMove, AddressOf CtrlActivator_MouseMoved
        ' Subscribes only when an entity exists; CleanUp makes the same check before
        ' unsubscribing.
        If CustomEntity IsNot Nothing Then
            AddHandler CustomEntity.Fields.FieldChanged, AddressOf Fields_FieldChanged
        End If
    End Sub

#End Region

#Region "BaseFieldControl Properties and Methods"

    ''' <summary>
    ''' Each RemoveHandler names the same method as its AddHandler in the constructor, so the
    ''' delegates match and are detached.
    ''' </summary>
    Public Overrides Sub CleanUp()
        If CustomEntity IsNot Nothing Then
            RemoveHandler CustomEntity.Fields.FieldChanged, AddressOf Fields_FieldChanged
        End If
        MyBase.CleanUp()
        RemoveHandler txtText.iLostFocus, AddressOf txtText_ILostFocus

        RemoveHandler CtrlActivator.Click, AddressOf CtrlActivator_Clicked
        RemoveHandler CtrlActivator.MouseMove, AddressOf CtrlActivator_MouseMoved
        ' txtText is disposed here, so the control cannot be shown again after CleanUp.
        txtText.Dispose()
    End Sub

    Private Sub CtrlActivator_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        OnClicked(sender, e)
    End Sub

    Private Sub CtrlActivator_MouseMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        OnMouseMoved(sender, e)
    End Sub

    Private Sub txtText_ILostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        OnExitField(sender, e)
    End Sub

    Public ReadOnly Property CustomEntityList() As CustomEntityList(Of CustomSubEntity)
        Get
            Return _CustomEntityList
        End Get
    End Property


#End Region

    Private Sub Fields_FieldChanged(ByVal FieldName As String)
        ' FieldChanged reports every field of the entity; only a matching name reloads the text
        ' from Field.GetValue.
        If FieldName = Field.Name Then
            txtText.Text = Field.GetValue(CustomEntity)
        End If
    End Sub

    Public Overrides ReadOnly Property InputControl() As System.Windows.Forms.Control
        Get
            Return txtText
        End Get
    End Property
#Region "Display Properties"
    Public Overrides ReadOnly Property TotalWidth() As Integer
        Get
            ' Adds 50 when an error is shown; a 100-wide label and 200-wide box give 350 with an
            ' error, 300 without.
            Return lblLabel.Width + txtText.Width + IIf(HasError, 50, 0)
        End Get
    End Property

    Public Overrides ReadOnly Property TotalHeight() As Integer
        Get
            Return txtText.Height
        End Get
    End Property
    Public Overrides Property FieldBackColor() As System.Drawing.Color
        Get
            Return txtText.BackColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            ' Skipped before txtText exists, and a failure to set the color is ignored.
            If txtText IsNot Nothing Then
                Try
                    txtText.BackColor = value
                Catch

                End Try

            End If
        End Set
    End Property

    Public Overrides ReadOnly Property Label() As System.Windows.Forms.Control
        Get
            Return lblLabel
        End Get
    End Property
#End Region

#Region "Component Events"
    Private Sub txtText_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtText.Resize
        OnResized(txtText, New System.EventArgs)

    End Sub

    Private Sub lblLabel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblLabel.MouseDown
        OnClicked(sender, e)
    End Sub

    Private Sub lblLabel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblLabel.MouseMove
        OnMouseMoved(sender, e)
    End Sub


#End Region

    Private Sub txtText_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtText.Validating
        ' Cancel is never set, so focus leaves even when validation sets an error.
        ValidateMe()
    End Sub

    Public Overrides Sub ValidateMe()
        ' Any exception during validation is swallowed, leaving whatever error was set up to that
        ' point.
        Try
            If Field Is Nothing OrElse Field.Field Is Nothing Then
                ' Returns before ClearError, so an earlier error stays shown.
                Return
            End If

            ' Clearing first means a corrected value no longer shows the old message.
            ClearError()

            If Not Field.Field.AllowEmpty Then
                ' Date-like types, FileAs included, are checked for blank on the date picker's
                ' text; all others on the inner TextBox text.
                Select Case CType(txtText.MutableEntityFieldDescriptor.ACTFieldType, MetaDataManager.ACTFieldType)
                    Case MetaDataManager.ACTFieldType.FileAs, MetaDataManager.ACTFieldType.Date, MetaDataManager.ACTFieldType.DateTime, MetaDataManager.ACTFieldType.NullTerminatedDate
                        If txtText.DatePickerControl IsNot Nothing AndAlso txtText.DatePickerControl.Text = "" Then
                            SetError(txtText, "Field cannot be blank")
                            Exit Sub
                        End If
                    Case Else
                        If txtText.TextBox.Text = "" Then
                            SetError(txtText, "Field cannot be blank")
                            Exit Sub
                        End If
                End Select
            End If

            Select Case Field.ACTFieldType
                Case MetaDataManager.ACTFieldType.Int, _
                    MetaDataManager.ACTFieldType.Int16, _
                    MetaDataManager.ACTFieldType.Int64

                    'Check to ensure that only #'s were entered.

                    If String.IsNullOrEmpty(txtText.TextBox.Text) Then
                        ' An empty integer field is filled with 0, so blank passes the numeric
                        ' check below.
                        txtText.TextBox.Text = 0
                    End If

                    ' IsNumeric also accepts decimals, so "1.5" gets no error here.
                    If Not IsNumeric(txtText.TextBox.Text) Then
                        SetError(txtText, "The value you typed must be a number.")
                        Exit Sub
                    End If

                ' Any and Money get no checks beyond the blank test.
                Case MetaDataManager.ACTFieldType.Any, MetaDataManager.ACTFieldType.Money

                ' Blank text is accepted here; only non-empty text that DateTime.TryParse rejects
                ' is flagged.
                Case MetaDataManager.ACTFieldType.DateTime

                    'Check to ensure that a valid date was entered.

                    If Not String.IsNullOrEmpty(txtText.TextBox.Text) AndAlso Not DateTime.TryParse(txtText.TextBox.Text, Nothing) Then
                        SetError(txtText, "Value must be a valid date.")
                        Exit Sub
                    End If

                Case MetaDataManager.ACTFieldType.String

                    If Field.HasDropdown Then
                        If Field.DropdownAttribute.IsLimitToList AndAlso txtText.TextBox.Text.Length > 0 Then
                            Dim MatchFound As Boolean = False
                            ' Each ";"-separated part, trimmed and lowercased, must equal some
                            ' lowercased pick list value; with Red and Blue listed, "Red; blue"
                            ' passes and "Red;Green" fails at Green.
                            For Each strValue As String In txtText.TextBox.Text.Split(";")
                                For Each Item As Act.Framework.PickLists.PickListItem In MetadataManager.ActFwk.PickLists.GetPickList(CType(Field.FieldDescriptor, ACTFieldDescriptor).FieldDescriptor).Items
                                    If Trim(LCase(strValue)) = LCase(Item.Value) Then
                                        MatchFound = True
                                        Exit For
                                    End If
                                Next
                                If Not MatchFound Then
                                    SetError(txtText, "Value does not match an item in the dropdown.")
                                    Exit Sub
                                End If
                                ' Reset so each part needs a match of its own.
                                MatchFound = False
                            Next
                        End If
                    End If
            End Select
        Catch
        End Try
    End Sub


    Public Overrides Sub RefreshValue(ByVal CSE As CustomSubEntity)
        ' Only defers to the base; the FieldChanged handler keeps the text current between
        ' refreshes.
        MyBase.RefreshValue(CSE)

    End Sub

End Class
