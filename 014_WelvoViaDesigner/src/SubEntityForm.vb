' Shows one custom sub-entity record as field controls laid out from a Screen definition, and lets
' managers and administrators redesign that layout in place. The Screen drives the table: its
' ControlAdded and ControlRemoved events build, wire and dispose each ACTFieldControl, and loading
' replays every existing item through the same add handler. In design mode, buttons, drag and drop
' and an application-wide key filter move or resize controls, and the cell positions are then
' written back into each ControlItem. Otherwise a screen script hears load, field-change and close
' events, OK validates, calculates and saves, and Cancel resets values.
Imports Act.Framework.CustomEntities
Imports Act.Framework.MutableEntities

Public Class SubEntityForm

#Region "Member Variables"

    ''' <summary>
    ''' Supplies the role flags used by the permission checks below, plus the script manager, the
    ''' calculations and metadata saving.
    ''' </summary>
    Private _MetadataManager As MetaDataManager

    ''' <summary>
    ''' The record being edited; when it is Nothing, field and grid controls get no entity list and
    ''' OK skips saving, calculations, the script and validation.
    ''' </summary>
    Private _SubEntity As CustomSubEntity
    ''' <summary>
    ''' Handed to the controls built by GetNewScreenControl as their EntityList.
    ''' </summary>
    Private _SubEntityList As CustomEntityList(Of CustomSubEntity)
    ''' <summary>
    ''' Table the sub-entity belongs to; its link flags shape the window title, and its indexer is
    ''' used to reload the record by ID when a lookup field changes.
    ''' </summary>
    Private _CustomTable As CustomTable
    Private _Title As String = "Title"

    ' The Screen object contains the actual layout information, this
    ' form simply takes the information in the screen object and displays
    ' it.
    Private _Screen As Layout.Screen

    ' Keep track of which control on the screen is selected
    Private _CurrentlySelectedField As ACTFieldControl

    ' If the screen is in design mode or just displaying data
    Private _DesignMode As Boolean

    ' Captures keyboard events
    Private _KeyboardMessageHandler As KeyboardMessageFilter
    ' The screen script
    Private _ScreenScript As IScript
    ' If we should suppress the running of the script
    Private _SuppressScripting As Boolean

    ' If the screen is in design mode, field properties should be visible
    Private _FieldProperties As FieldProperties

#End Region
#Region "Construction"

    ''' <summary>
    ''' Only shapes the empty layout table and picks the toolbar options; no field controls exist
    ''' until the Load handler replays the Screen's items. The Shift and Control checks read the
    ''' modifier keys held at the moment the form is constructed, so they act as launch-time
    ''' switches.
    ''' </summary>
    Public Sub New(ByVal MetadataManager As MetaDataManager, ByVal CustomTable As CustomTable, ByVal Screen As Layout.Screen)
        InitializeComponent()

        _MetadataManager = MetadataManager
        _CustomTable = CustomTable
        _Screen = Screen

        '//
        '// Setup the main layout table based on the screen definition
        '//

        Me.Table.AllowDrop = True

        ' Setup the table with the number of columns
        Me.Table.ColumnCount = Screen.NumCols
        ' ...the first column will be for labels so it is considered
        ' to be an autosized column so that the field will automatically
        ' resize the table to fit the label text
        For intCols As Integer = 1 To Me.Table.ColumnCount - 1
            ' Adds one style fewer than the column count, for example 3 for a 4-column screen, in
            ' the same way the row loop below does.
            Me.Table.ColumnStyles.Add(New ColumnStyle())
        Next

        ' Setup the table with the number of rows
        Me.Table.RowCount = Screen.NumRows
        ' ...an initial row style is automatically added when the
        ' row count is set, so we will cycle through one less
        For i As Integer = 1 To Me.Table.RowCount - 1
            Me.Table.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        Next

        ' Logging is skipped unless both CustomTable and Screen are set, since both names are
        ' concatenated into the message.
        If (Not CustomTable Is Nothing AndAlso Not Screen Is Nothing) Then
            Log.WriteToLog("Loading Sub-Entity Form: CustomTable-" & CustomTable.DisplayName & " | Screen-" & Screen.Name, Log.DiagnosticLevel.InfoLog)
        End If

        ' Check if shift was held down.  If so display design mode button.
        If Control.ModifierKeys = Keys.Shift Then
            ' Holding Shift while the form is created reveals the design button and the manual
            ' save link, but only for managers and administrators; for other users the key has no
            ' effect.
            If MetadataManager.IsUserManager OrElse MetadataManager.IsUserAdministrator Then
                btnDesignMode.Visible = True
                lnkSaveMetadata.Visible = True
            End If
        End If

        ' Holding Control at creation turns off the screen script for this instance. DesignMode
        ' here is the form's own property, whose field is still False at this point, so in
        ' practice only the Control key triggers this.
        If Control.ModifierKeys = Keys.Control OrElse Me.DesignMode Then _
            Me.SuppressScripting = True

        ' disable gridlines as the default is to hide them.
        Me.chkGridlines.Visible = False
    End Sub

#End Region
#Region "Properties"
    Private ReadOnly Property MetadataManager() As MetaDataManager
        Get
            Return _MetadataManager
        End Get
    End Property

    ''' <summary>
    ''' Gets/Sets the custom table this subentity screen is being reviewed on.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CustomTable() As CustomTable
        Get
            Return _CustomTable
        End Get
        Set(ByVal value As CustomTable)
            _CustomTable = value
        End Set
    End Property

    ''' <summary>
    ''' If we should suppress the running of the script
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SuppressScripting() As Boolean
        Get
            Return _SuppressScripting
        End Get
        Set(ByVal value As Boolean)
            _SuppressScripting = value
        End Set
    End Property

    ''' <summary>
    ''' Gets/Sets the subentity for which the screen data is
    ''' to be displayed in.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SubEntity() As CustomSubEntity
        Get
            Return _SubEntity
        End Get
        Set(ByVal value As CustomSubEntity)
            ' Besides storing the record, the setter extends the window title with the names of
            ' the contacts, companies and groups linked to it, reading each kind only when the
            ' table allows that link. Any failure while reading links is logged and leaves the
            ' title as it was; the record itself is still stored.
            _SubEntity = value

            If Not SubEntity Is Nothing Then
                Try

                    ' Each name is appended with a leading separator, so linked contacts Ann and
                    ' Bob build ", Ann, Bob".
                    Dim temp As String = ""
                    If Me.CustomTable.AllowedLinkToContact Then
                        Dim contacts As Act.Framework.Contacts.ContactList = SubEntity.GetContacts(Nothing)
                        If Not contacts Is Nothing Then
                            For Each contact As Act.Framework.Contacts.Contact In contacts
                                temp = temp & ", " & contact.FullName
                            Next
                        End If
                    End If

                    If Me.CustomTable.AllowedLinkToCompany Then
                        Dim companies As Act.Framework.Companies.CompanyList = SubEntity.GetCompanies(Nothing)
                        If Not companies Is Nothing Then
                            For Each company As Act.Framework.Companies.Company In companies
                                temp = temp & ", " & company.Name
                            Next
                        End If
                    End If

                    If Me.CustomTable.AllowedLinkToGroup Then
                        Dim groups As Act.Framework.Groups.GroupList = SubEntity.GetGroups(Nothing)
                        If Not groups Is Nothing Then
                            For Each group As Act.Framework.Groups.Group In groups
                                temp = temp & ", " & group.Name
                            Next
                        End If
                    End If

                    ' The first two characters are the leading separator; ", Ann, Bob" adds " -
                    ' Ann, Bob" to the current title. An empty string means no links were found
                    ' and the title is left unchanged.
                    If temp.Length >= 2 Then
                        Title = Title & " - " & temp.Substring(2)
                    End If

                Catch ex As Exception
                    Log.WriteToLog("Error setting sub-entity form title: ", ex, Log.DiagnosticLevel.ErrorLog)
                End Try
            End If

        End Set
    End Property

    ''' <summary>
    ''' Gets/Sets the script for this screen
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ScreenScript() As IScript
        Get
            Return _ScreenScript
        End Get
        Set(ByVal value As IScript)
            _ScreenScript = value
        End Set
    End Property

    Private Property FieldProperties() As FieldProperties
        Get
            Return _FieldProperties
        End Get
        Set(ByVal value As FieldProperties)
            _FieldProperties = value
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets the subentity list the subentity currently
    ''' being displayed is part of.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SubEntityList() As CustomEntityList(Of CustomSubEntity)
        Get
            Return _SubEntityList
        End Get
        Set(ByVal value As CustomEntityList(Of CustomSubEntity))
            _SubEntityList = value
        End Set
    End Property

    ''' <summary>
    ''' The screen this form is displaying.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Screen() As Layout.Screen
        Get
            Return _Screen
        End Get
    End Property

    ''' <summary>
    ''' Gets/sets the field for the screen that
    ''' is currently selected.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Property CurrentlySelectedField() As ACTFieldControl
        Get
            Return _CurrentlySelectedField
        End Get
        Set(ByVal value As ACTFieldControl)
            ' Selecting a field enables the six move, remove and properties buttons and points an
            ' open properties window at the new control item; clearing the selection disables them
            ' and empties that window. The setter does not touch the control's highlight, so
            ' callers set SetSelectedMode themselves, as ScreenControl_MouseDown does.
            _CurrentlySelectedField = value

            If Not CurrentlySelectedField Is Nothing Then

                btnRemoveField.Enabled = True
                btnFieldProperties.Enabled = True
                btnFieldUp.Enabled = True
                btnFieldDown.Enabled = True
                btnFieldLeft.Enabled = True
                btnFieldRight.Enabled = True

                If Not Me.FieldProperties Is Nothing Then Me.FieldProperties.ControlItem = value.ControlItem

            Else

                btnRemoveField.Enabled = False
                btnFieldProperties.Enabled = False
                btnFieldUp.Enabled = False
                btnFieldDown.Enabled = False
                btnFieldLeft.Enabled = False
                btnFieldRight.Enabled = False

                If Not Me.FieldProperties Is Nothing Then Me.FieldProperties.ControlItem = Nothing

            End If

        End Set
    End Property

    ' Returns the control item of the gui object
    ' that is currently selected
    Private ReadOnly Property CurrentlySelectedControl() As Layout.ControlItem
        Get
            ' Nothing whenever no field is selected, which is what KeyboardMessageFilter tests
            ' before acting on a key.
            If Not Me.CurrentlySelectedField Is Nothing Then
                Return Me.CurrentlySelectedField.ControlItem
            End If

            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Gets/sets whether or not this screen is currently 
    ''' in design mode.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DesignMode() As Boolean
        Get
            Return _DesignMode
        End Get
        Set(ByVal value As Boolean)
            ' Users who are neither administrator nor manager can never change the mode: asking to
            ' turn it on shows a message, while turning it off returns silently, which is what
            ' happens when such a user closes the form.
            If Not MetadataManager.IsUserAdministrator AndAlso Not MetadataManager.IsUserManager Then
                If value Then MsgBox("You do not have sufficient permission to modify these screens", MsgBoxStyle.Information)
                Exit Property
            End If

            ' The field is stored before the loop and branches below, which read it back through
            ' the property.
            _DesignMode = value

            ' Set the design mode for all the controls on the screen
            ' and the screen itself.
            pnlDesigner.Visible = Me.DesignMode
            chkGridlines.Visible = Me.DesignMode

            Try
                ' Each child whose exact type is ACTFieldControl is switched to the new mode and
                ' unhighlighted; a failure on one control is logged and the rest are still
                ' processed.
                For Each Control As Control In Table.Controls
                    Try
                        If Control.GetType Is GetType(ACTFieldControl) Then
                            CType(Control, ACTFieldControl).SetDesignMode = value
                            CType(Control, ACTFieldControl).SetSelectedMode = False
                        End If
                    Catch ex As Exception
                        Log.WriteToLog("Error setting design mode for a control.  Mode = " & value & ".", ex, Log.DiagnosticLevel.ErrorLog)
                    End Try
                Next

                If Me.DesignMode Then
                    ' Layout is suspended so the border, button and width changes are applied
                    ' together.
                    Me.SuspendLayout()
                    btnDesignMode.Text = "Exit"
                    Me.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
                    Me.ShowCancelButton = False
                    ' While the design button is visible the OK button is hidden, so the design
                    ' button, now captioned Exit, is the way out of design mode.
                    Me.ShowOKButton = Not ShowDesignerButton
                    ' The form grows by the designer panel's width so showing the panel does not
                    ' shrink the table area; leaving design mode subtracts the same amount.
                    Me.Width += Me.pnlDesigner.Width

                    ' Cell borders follow the gridlines checkbox, which is visible only in design
                    ' mode; leaving design mode forces them off.
                    If chkGridlines.Checked Then Table.CellBorderStyle = TableLayoutPanelCellBorderStyle.Inset _
                    Else Table.CellBorderStyle = TableLayoutPanelCellBorderStyle.None

                    ' Add key handlers
                    _KeyboardMessageHandler = New KeyboardMessageFilter
                    ' The filter keeps a back-reference to this form so arrow keys can act on the
                    ' current selection; it is registered for the whole application, and the exit
                    ' branch below removes it again.
                    _KeyboardMessageHandler.sef = Me
                    Application.AddMessageFilter(_KeyboardMessageHandler)
                    Me.ResumeLayout()

                Else
                    Me.SuspendLayout()
                    ' The current form size is recorded in the Screen definition each time design
                    ' mode is switched off, so resizing done in the designer is kept.
                    Me.Screen.ScreenSize = Me.Size

                    btnDesignMode.Text = "Design"
                    Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
                    Table.CellBorderStyle = TableLayoutPanelCellBorderStyle.None
                    ' Clearing the selection disables the field buttons and empties the properties
                    ' window before the key filter goes away.
                    Me.CurrentlySelectedField = Nothing
                    Me.ShowCancelButton = True
                    Me.ShowOKButton = True
                    Me.Width -= Me.pnlDesigner.Width

                    ' Remove the key handlers
                    If Not _KeyboardMessageHandler Is Nothing Then
                        ' Removing the filter and dropping its back-reference stops arrow keys
                        ' from reaching this form after design mode ends or the form closes.
                        Application.RemoveMessageFilter(_KeyboardMessageHandler)
                        _KeyboardMessageHandler.sef = Nothing
                        _KeyboardMessageHandler = Nothing
                    End If

                    ' The properties window belongs to design mode, so it is closed when that mode
                    ' ends.
                    If Not Me.FieldProperties Is Nothing Then Me.FieldProperties.Close()

                    Me.ResumeLayout()
                End If
            Catch ex As Exception
                Log.WriteToLog("Error switching between design mode.  Mode = " & value & ".", ex, Log.DiagnosticLevel.ErrorLog)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets the visibility of the designer button.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ShowDesignerButton() As Boolean
        Get
            Return Me.btnDesignMode.Visible
        End Get
        Set(ByVal value As Boolean)
            Me.btnDesignMode.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets the background color of the layout table.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TableBackColor() As System.Drawing.Color
        Get
            Return Me.Table.BackColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            Me.Table.BackColor = value
            Me.picBackgroundColor.BackColor = value
        End Set
    End Property

#End Region
#Region "Events"

    Private Sub SubEntityForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Subscribing before the replay below means the initial build and every later
        ' Screen.AddControl or RemoveControl go through the same two handlers.
        AddHandler Screen.ControlAdded, AddressOf Screen_ControlAdded
        AddHandler Screen.ControlRemoved, AddressOf Screen_ControlRemoved

        If Not Screen Is Nothing Then
            Table.SuspendLayout()
            ' Each stored ControlItem is fed to Screen_ControlAdded as if it had just been added;
            ' layout is suspended so the table is arranged once after all controls are placed.
            For Each ControlItem As Layout.ControlItem In Screen.Controls
                Screen_ControlAdded(Screen, New Layout.ControlAddedEventArgs(ControlItem))
            Next
            Table.ResumeLayout()
        End If

        ' Tab order is computed once, after all controls sit in their cells; controls added later
        ' in the designer are not renumbered here.
        SetTabOrder()

        ' Check to see if we should suppress the script running
        If Not SuppressScripting AndAlso Not DesignMode Then

            ' Check to see if there is a script for this screen
            ScreenScript = MetadataManager.ScriptManager.GetIScript(Me)
            ' The script is looked up only when scripting is not suppressed and the form is not in
            ' design mode; when none exists ScreenScript stays Nothing, which also turns off the
            ' field-change and close callbacks. An exception from OnLoad is logged and the form
            ' still opens.
            If Not ScreenScript Is Nothing Then
                Try
                    ' OnLoad
                    ScreenScript.OnLoad(New ScriptOnLoadEventArgs)

                Catch ex As Exception
                    Log.WriteToLog("There was an error running a script.", ex, Log.DiagnosticLevel.ErrorLog)
                End Try
            End If
        End If

    End Sub

    Private Sub SubEntityForm_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Closed

        ' Leaving design mode first removes the key filter and closes the properties window, then
        ' UnloadScreen detaches handlers and disposes every field control and the table, so the
        ' layout cannot be rebuilt afterwards.
        Me.DesignMode = False
        UnloadScreen()
        Me.Icon.Dispose()
        Me.Icon = Nothing

        GC.Collect()
    End Sub

    ''' <summary>
    ''' The field for the screen control has changed.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ScreenControl_FieldChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        ' A change in a lookup field can alter related records, so the sub-entity is fetched again
        ' from the table by its ID and each related-entity control in the table refreshes from
        ' that copy. An error in one control is ignored so the others still refresh.
        If CType(sender, ACTFieldControl).FieldControl.GetType Is GetType(LookupFieldControl) Then
            Dim sub1 As CustomSubEntity = Me.CustomTable(Me.SubEntity.ID.ToString)

            For Each c As Object In Me.Table.Controls
                Try
                    If c.GetType Is GetType(ACTFieldControl) Then
                        If CType(c, ACTFieldControl).FieldControl.GetType Is GetType(RelatedEntityFieldControl) Then
                            CType(c, ACTFieldControl).FieldControl.RefreshValue(sub1)
                        End If
                    End If
                Catch ex As Exception
                End Try
            Next

        End If

        ' The script receives the changed Field, or the Relationship for grid controls; controls
        ' with neither are not reported. Script errors are logged and do not undo the change.
        If Not ScreenScript Is Nothing Then
            Try
                ' OnFieldChange
                If Not CType(sender, ACTFieldControl).Field Is Nothing Then

                    ScreenScript.OnFieldChange(New ScriptOnFieldChangeEventArgs(CType(sender, ACTFieldControl).Field))

                ElseIf Not CType(sender, ACTFieldControl).Relationship Is Nothing Then

                    ScreenScript.OnFieldChange(New ScriptOnFieldChangeEventArgs(CType(sender, ACTFieldControl).Relationship))

                End If

            Catch ex As Exception
                Log.WriteToLog("There was an error running a script.", ex, Log.DiagnosticLevel.ErrorLog)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Handles when the user clicks on a field control.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub ScreenControl_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If Not Me.DesignMode Then Exit Sub

        ' Left-click toggles selection in three cases: nothing selected selects this control,
        ' clicking the selected control deselects it, and clicking another moves the highlight.
        ' Clicking A, then B, then B again leaves nothing selected.
        Dim fieldControl As ACTFieldControl = CType(sender, ACTFieldControl)

        ' Select the control on left click (single)
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            If Me.CurrentlySelectedField Is Nothing Then
                Me.CurrentlySelectedField = fieldControl
                Me.CurrentlySelectedField.SetSelectedMode = True
            ElseIf Me.CurrentlySelectedField Is fieldControl Then
                Me.CurrentlySelectedField.SetSelectedMode = False
                Me.CurrentlySelectedField = Nothing
            Else
                Me.CurrentlySelectedField.SetSelectedMode = False
                Me.CurrentlySelectedField = fieldControl
                Me.CurrentlySelectedField.SetSelectedMode = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles when the user drags one of the field control.
    ''' NOTE: This event is only valid when the screen
    ''' is in design mode.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub ScreenControl_MouseMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Dragging a field control with the left button starts a copy drag carrying its Field or
        ' Relationship, which Table_DragDrop then places at the drop cell. Pictures and labels
        ' carry neither and start no drag.
        If e.Button = System.Windows.Forms.MouseButtons.Left AndAlso Me.DesignMode Then

            ' Start a drag event
            Dim fieldControl As ACTFieldControl = CType(sender, ACTFieldControl)
            If Not fieldControl.Field Is Nothing Then

                Dim fld As Field = fieldControl.Field
                Me.DoDragDrop(fld, DragDropEffects.Copy)

            ElseIf Not fieldControl.Relationship Is Nothing Then
                Dim rel As Relationship = fieldControl.Relationship
                Me.DoDragDrop(rel, DragDropEffects.Copy)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles when a control has been added to the
    ''' screens collection.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Screen_ControlAdded(ByVal sender As Object, ByVal e As Layout.ControlAddedEventArgs)
        ' Builds the control for a newly added ControlItem and places it in the table at the
        ' item's stored cell and spans. If GetNewScreenControl throws or returns Nothing, the item
        ' stays in the Screen but nothing is shown for it.
        Dim ControlItem As Layout.ControlItem = e.Control
        Dim FieldControl As ACTFieldControl = Nothing

        Try
            'Get a control matching the definition
            FieldControl = GetNewScreenControl(ControlItem)
        Catch ex As Exception
            If Not ControlItem Is Nothing AndAlso Not ControlItem.Field Is Nothing Then
                Log.WriteToLog("There was an error getting an actfieldcontrol for " & ControlItem.Field.DisplayName, ex, Log.DiagnosticLevel.ErrorLog)
            Else
                Log.WriteToLog("There was an error getting an actfieldcontrol", ex, Log.DiagnosticLevel.ErrorLog)
            End If
        End Try

        If Not FieldControl Is Nothing Then
            Try
                ' Keep a link between the control and the field control item
                FieldControl.ControlItem = ControlItem
                ControlItem.FieldControl = FieldControl

                Dim positionControl As Layout.TableLayoutPosition = ControlItem.LayoutPosition
                ' Items without a LayoutPosition get no event handlers and are not added to the
                ' table, so they cannot be seen or selected.
                If Not positionControl Is Nothing Then
                    AddHandler positionControl.RowSpanChanged, AddressOf ControlItem_RowSpanChanged
                    AddHandler positionControl.ColumnSpanChanged, AddressOf ControlItem_ColumnSpanChanged

                    ' Handle events from the control
                    AddHandler FieldControl.MouseDown, AddressOf ScreenControl_MouseDown
                    AddHandler FieldControl.MouseMove, AddressOf ScreenControl_MouseMoved
                    AddHandler FieldControl.FieldChanged, AddressOf ScreenControl_FieldChanged

                    ' Add the controls to the layout table
                    Me.Table.Controls.Add(FieldControl, positionControl.Column, positionControl.Row)
                    ' Spans are applied after the control is in the table; UpdateLabelWidths then
                    ' realigns the labels of its column to include the new one.
                    Me.Table.SetRowSpan(FieldControl, positionControl.RowSpan)
                    Me.Table.SetColumnSpan(FieldControl, positionControl.ColumnSpan)

                    UpdateLabelWidths(positionControl.Column)
                End If

                ' Set design mode of calculation results
                For Each calc As Calculation In MetadataManager.Calculations
                    If calc.ResultField Is FieldControl.Field Then FieldControl.SetDesignMode = True
                Next

                ' Set design mode of browse data users
                If Me.DesignMode OrElse Me.MetadataManager.IsBrowseUser Then FieldControl.SetDesignMode = True

            Catch ex As Exception
                Log.WriteToLog("There was an error adding an actfieldcontrol to the form.", ex, Log.DiagnosticLevel.ErrorLog)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Handles when a control has been removed from the screens
    ''' collection of controls.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Screen_ControlRemoved(ByVal sender As Object, ByVal e As Layout.ControlRemovedEventArgs)
        ' Mirrors Screen_ControlAdded: detaches the same span and control handlers, takes the
        ' control out of the table, then cleans it up and disposes it. It reads LayoutPosition and
        ' FieldControl without checks, so it depends on the item having been placed by the add
        ' handler.
        Dim ControlItem As Layout.ControlItem = e.Control

        Dim positionControl As Layout.TableLayoutPosition = ControlItem.LayoutPosition
        RemoveHandler positionControl.RowSpanChanged, AddressOf ControlItem_RowSpanChanged
        RemoveHandler positionControl.ColumnSpanChanged, AddressOf ControlItem_ColumnSpanChanged

        ' Killall handlers
        RemoveHandler ControlItem.FieldControl.MouseDown, AddressOf ScreenControl_MouseDown
        RemoveHandler ControlItem.FieldControl.MouseMove, AddressOf ScreenControl_MouseMoved
        RemoveHandler ControlItem.FieldControl.FieldChanged, AddressOf ScreenControl_FieldChanged

        Table.Controls.Remove(ControlItem.FieldControl)
        ControlItem.FieldControl.CleanUp()
        ControlItem.FieldControl.Dispose()
    End Sub

    ''' <summary>
    ''' Handles when a control items rowspan changes.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub ControlItem_RowSpanChanged(ByVal sender As Object, ByVal e As Layout.LayoutPositionChangedEventArgs)
        ' Update just the specific spanned control
        If Me.Table Is Nothing Then Exit Sub

        ' The sender is cast to a ControlItem, not to the position object, and the new span is
        ' read back from its LayoutPosition, so only that one control's row span changes in the
        ' table.
        Table.SetRowSpan(CType(sender, Layout.ControlItem).FieldControl, CType(CType(sender, Layout.ControlItem).LayoutPosition, Layout.TableLayoutPosition).RowSpan)
    End Sub

    ''' <summary>
    ''' Handles when a control items column span is changed.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub ControlItem_ColumnSpanChanged(ByVal sender As Object, ByVal e As Layout.LayoutPositionChangedEventArgs)
        ' Table is Nothing once UnloadScreen has run, so span events arriving after the form
        ' closed are ignored.
        If Me.Table Is Nothing Then Exit Sub

        ' Update just the specific spanned control
        Table.SetColumnSpan(CType(sender, Layout.ControlItem).FieldControl, CType(CType(sender, Layout.ControlItem).LayoutPosition, Layout.TableLayoutPosition).ColumnSpan)

    End Sub

    Private Sub btnFieldDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFieldDown.Click
        ' Moves the selected control one row down by trading places with whatever sits directly
        ' below its span. The check compares the stored row with the last row index, so a control
        ' on the bottom row stays put.
        If Not Me.CurrentlySelectedField Is Nothing Then

            If CType(Me.CurrentlySelectedControl.LayoutPosition, Layout.TableLayoutPosition).Row < Me.Screen.NumRows - 1 Then

                Dim column As Integer = GetColumn(Me.CurrentlySelectedField)
                Dim row As Integer = GetRow(Me.CurrentlySelectedField)

                Dim movedControls As New ArrayList

                ' Collects each control in the row just below the span, across every column the
                ' selected control covers. For a control at column 1, row 2 spanning 2 columns and
                ' 1 row, cells (1,3) and (2,3) are checked.
                For c As Integer = column To column + (Me.Table.GetColumnSpan(Me.CurrentlySelectedField) - 1)
                    Dim ctrl As Control = Me.Table.GetControlFromPosition(c, row + Me.Table.GetRowSpan(Me.CurrentlySelectedField))
                    If Not ctrl Is Nothing Then movedControls.Add(ctrl)
                Next

                ' The selected control is removed first so its old cell is free for the collected
                ' controls to move up into.
                Me.Table.Controls.Remove(Me.CurrentlySelectedField)

                For Each ctrl As Control In movedControls
                    Table.SetRow(ctrl, row)
                Next

                ' Re-adding at row + 1 puts the selected control where the moved controls were; in
                ' the example it lands on row 3 while they move to row 2.
                Me.Table.Controls.Add(Me.CurrentlySelectedField, column, row + 1)

                ' The table's new cells are copied into each ControlItem so the Screen definition,
                ' and the position checks in these handlers, match what is shown.
                Me.SetControlItemPositions()

                Me.Table.Visible = True
            End If
        End If
    End Sub


    Private Sub btnFieldUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFieldUp.Click
        ' Mirror of the down move: the controls in the row above take the selected control's last
        ' row, and it moves up one row. Both the stored row and the live table row are checked so
        ' the top row is left alone.
        If Not Me.CurrentlySelectedField Is Nothing Then
            If CType(Me.CurrentlySelectedControl.LayoutPosition, Layout.TableLayoutPosition).Row > 0 Then

                Dim column As Integer = GetColumn(Me.CurrentlySelectedField)
                Dim row As Integer = GetRow(Me.CurrentlySelectedField)

                If row > 0 Then

                    Dim movedControls As New ArrayList

                    For c As Integer = column To column + (Me.Table.GetColumnSpan(Me.CurrentlySelectedField) - 1)
                        Dim ctrl As Control = Me.Table.GetControlFromPosition(c, row - 1)
                        If Not ctrl Is Nothing Then movedControls.Add(ctrl)
                    Next

                    Me.Table.Controls.Remove(Me.CurrentlySelectedField)

                    For Each ctrl As Control In movedControls
                        ' Moved controls go to row + RowSpan - 1; with a one-row control at row 3,
                        ' the controls from row 2 go to row 3 and the selected control to row 2.
                        Table.SetRow(ctrl, row + Table.GetRowSpan(Me.CurrentlySelectedField) - 1)
                    Next

                    Me.Table.Controls.Add(Me.CurrentlySelectedField, column, row - 1)

                End If

                Me.SetControlItemPositions()

                Me.Table.Visible = True
            End If
        End If
    End Sub

    Private Sub btnFieldLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFieldLeft.Click
        ' Moves the selected control one column left. Unlike the vertical moves, it is removed
        ' before its neighbours are found, and the control left of it in each row of its span is
        ' shifted to column + ColumnSpan - 1.
        If Not Me.CurrentlySelectedField Is Nothing Then

            If CType(Me.CurrentlySelectedControl.LayoutPosition, Layout.TableLayoutPosition).Column > 0 Then

                Dim column As Integer = GetColumn(Me.CurrentlySelectedField)
                Dim row As Integer = GetRow(Me.CurrentlySelectedField)

                If column > 0 Then

                    Me.Table.Controls.Remove(Me.CurrentlySelectedField)

                    ' For a one-column control at column 2 covering rows 4 and 5, controls at
                    ' (1,4) and (1,5) move to column 2 and the selected control goes to column 1.
                    For r As Integer = row To row + (Me.Table.GetRowSpan(Me.CurrentlySelectedField) - 1)
                        Dim ctrl As Control = Me.Table.GetControlFromPosition(column - 1, r)
                        If Not ctrl Is Nothing Then Table.SetColumn(ctrl, column + Me.Table.GetColumnSpan(Me.CurrentlySelectedField) - 1)
                    Next

                    Me.Table.Controls.Add(Me.CurrentlySelectedField, column - 1, row)

                    Me.SetControlItemPositions()

                    Me.Table.Visible = True
                    ' Labels in both columns are realigned because each column gained and lost a
                    ' control.
                    UpdateLabelWidths(column)
                    UpdateLabelWidths(column - 1)
                End If
            End If
        End If
    End Sub

    Private Sub btnFieldRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFieldRight.Click
        ' Moves the selected control one column right, shifting the controls just past its span
        ' into its old column. With a one-column control at column 1, controls at column 2 move to
        ' column 1 and the selected control to column 2. The stored column must be below NumCols -
        ' 1.
        If Not Me.CurrentlySelectedField Is Nothing Then

            If CType(Me.CurrentlySelectedControl.LayoutPosition, Layout.TableLayoutPosition).Column < Me.Screen.NumCols - 1 Then

                Dim column As Integer = GetColumn(Me.CurrentlySelectedField)
                Dim row As Integer = GetRow(Me.CurrentlySelectedField)

                Me.Table.Controls.Remove(Me.CurrentlySelectedField)

                For r As Integer = row To row + (Me.Table.GetRowSpan(Me.CurrentlySelectedField) - 1)
                    Dim ctrl As Control = Me.Table.GetControlFromPosition(column + Me.Table.GetColumnSpan(Me.CurrentlySelectedField), r)
                    If Not ctrl Is Nothing Then Table.SetColumn(ctrl, column)
                Next

                Me.Table.Controls.Add(Me.CurrentlySelectedField, column + 1, row)

                Me.SetControlItemPositions()

                Me.Table.Visible = True
                UpdateLabelWidths(column + 1)
                UpdateLabelWidths(column)
            End If
        End If
    End Sub

    Private Sub btnAddField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddField.Click

        Dim listFields As New FieldList(Me.CustomTable, Screen)
        Dim bolInserted As Boolean = False

        ' The button is disabled before the modeless dialog opens, so a second copy cannot be
        ' opened from it.
        Me.btnAddField.Enabled = False
        Dim screenForm As New AddFieldToScreenDialog(Me.CustomTable, Screen, Me)
        screenForm.Show(Me)

    End Sub

    Private Sub btnRemoveField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveField.Click
        If Not Me.CurrentlySelectedField Is Nothing Then
            ' Removal goes through the Screen so the definition changes; the table control is
            ' detached and disposed by Screen_ControlRemoved when the Screen raises that event,
            ' and clearing the selection then disables the field buttons.
            Me.Screen.RemoveControl(CurrentlySelectedField.ControlItem)
            Me.CurrentlySelectedField = Nothing
        End If
    End Sub

    Private Sub btnDesignMode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDesignMode.Click
        ' Toggling goes through the DesignMode setter, so users without rights get a message and
        ' nothing changes.
        DesignMode = Not DesignMode
    End Sub

    Private Sub btnFieldProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFieldProperties.Click
        If Not Me.CurrentlySelectedField Is Nothing Then

            ' A visible properties window is reused; a closed or hidden one is replaced by a new
            ' window for the selected item.
            If Me.FieldProperties Is Nothing OrElse Not Me.FieldProperties.Visible Then _
                Me.FieldProperties = New FieldProperties(Me.CurrentlySelectedField.ControlItem)

            ' Hidden before Show and made visible only after it is moved, so it never flashes at a
            ' default spot.
            Me.FieldProperties.Visible = False
            Me.FieldProperties.Show(Me)

            Dim iLeft As Integer = 0

            ' The window goes just right of this form if it fits on the monitor, else flush
            ' against the monitor's right edge. With this form's right at 900, a 300-wide window
            ' and a monitor edge at 1024, 1200 exceeds 1024, so Left becomes 724.
            If (Me.FieldProperties.Width + Me.Right) <= System.Windows.Forms.Screen.FromControl(Me).Bounds.Right Then
                iLeft = Me.Right
            Else
                iLeft = System.Windows.Forms.Screen.FromControl(Me).Bounds.Right - Me.FieldProperties.Width
            End If

            Me.FieldProperties.Location = New Point(iLeft, Me.Top + 150)
            Me.FieldProperties.Visible = True
        End If
    End Sub

    Private Sub BackgroundColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picBackgroundColor.Click, gbBackgroundColor.Click

        ' The dialog starts from the current swatch colour; on OK the swatch, the live table and
        ' the Screen definition all take the new colour, so it is kept with the layout.
        Dim dlg As New ColorDialog
        dlg.Color = picBackgroundColor.BackColor
        If dlg.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            picBackgroundColor.BackColor = dlg.Color
            Me.Table.BackColor = dlg.Color
            Me.Screen.TableBackColor = dlg.Color
        End If
    End Sub

    Private Sub btnAddImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddImage.Click

        Dim dlg As New OpenFileDialog
        dlg.Filter = "Pictures|*.gif;*.png;*.jpg|All Files|*.*"
        If dlg.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then

            ' Get the image
            Dim img As Image = Image.FromFile(dlg.FileName)

            ' Add it to the screen
            Dim imageAdded As Boolean = False
            ' Finds the first empty cell scanning rows from the top and, in each row, only the
            ' first three columns or fewer on narrower screens. The flag stops further additions
            ' without leaving the loops; when every scanned cell is full the image is silently not
            ' added.
            For R As Integer = 0 To Table.RowCount - 1
                For C As Integer = 0 To Math.Min(2, Table.ColumnCount - 1)

                    If Not imageAdded AndAlso Table.GetControlFromPosition(C, R) Is Nothing Then

                        Log.WriteToLog("Adding a new picture to the screen at " & R & ", " & C, Log.DiagnosticLevel.InfoLog)
                        ' The picture is added through the Screen, whose ControlAdded event is
                        ' what builds and places its control here.
                        Me.Screen.AddControl(New Layout.ControlItem(img, New Layout.TableLayoutPosition(R, C, 1, 1), Screen))

                        imageAdded = True
                    End If
                Next
            Next

        End If
    End Sub

    Private Sub btnAddText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddText.Click
        ' Add it to the screen
        Dim textAdded As Boolean = False

        ' Same first-empty-cell scan as for images, limited to the first three columns of each
        ' row.
        For R As Integer = 0 To Table.RowCount - 1
            For C As Integer = 0 To Math.Min(2, Table.ColumnCount - 1)

                If Not textAdded AndAlso Table.GetControlFromPosition(C, R) Is Nothing Then
                    ' The flag is set before prompting, so the user is asked once, for the first
                    ' empty cell; an empty answer or Cancel, which InputBox returns as an empty
                    ' string, adds nothing.
                    textAdded = True

                    ' Get the text.
                    Dim labelText As String = InputBox("What text would you like to have in the label?", "Text")

                    ' Add it to the screen
                    If Not String.IsNullOrEmpty(labelText) Then
                        Log.WriteToLog("Adding a new text control to the screen at " & R & ", " & C, Log.DiagnosticLevel.InfoLog)
                        Me.Screen.AddControl(New Layout.ControlItem(labelText, New Layout.TableLayoutPosition(R, C, 1, 1), Screen))
                    End If

                End If
            Next
        Next
    End Sub

    ' Handles when the user clicks on the edit script button.
    Private Sub btnEditScript_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditScript.Click
        ' Editing is offered only when the metadata reports the scripting feature; otherwise a
        ' shared notice is shown.
        If MetadataManager.ContainsFeature(Globals.Features.Scripting) Then

            Dim scriptEditor As New ScriptEditor(MetadataManager)
            Dim scriptObject As Scripting.Script = MetadataManager.ScriptManager.Script(Me.Screen)
            ' A screen without a script gets a new one, bound to this Screen and registered with
            ' the script manager before the editor opens, so the editor always works on a
            ' registered script.
            If scriptObject Is Nothing Then
                scriptObject = New WelvoVia.Designer.Scripting.Script(MetadataManager)
                scriptObject.Screen = Screen
                MetadataManager.ScriptManager.AddScript(scriptObject)
            End If
            scriptEditor.Script = scriptObject
            scriptEditor.ShowDialog(Me)

        Else
            Globals.FeatureNotAvailable()
        End If
    End Sub

    ' Handles when the user clicks on the save metadata link.
    Private Sub lnkSaveMetadata_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkSaveMetadata.LinkClicked
        ' Saves the whole metadata file only after the user confirms the warning.
        If MsgBox("Warning!  It is not recommended that you save using this method.  Are you sure you want to continue?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            MetadataManager.Save(Globals.MetadataFile, "Manual SubEntity Save")
        End If
    End Sub

    ''' <summary>
    ''' Order matters here: leave design mode and record the size, save the record, run calculations
    ''' whose relationship's child table is this table, let the script veto closing, validate the
    ''' controls and save again. Browse users skip all of that and just close. Any step that sets
    ''' DialogResult to None keeps the form open.
    ''' </summary>
    Protected Overrides Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try

            Dim hasErrors As Boolean = False

            If Not MetadataManager.IsBrowseUser Then

                If DesignMode Then DesignMode = False

                Me.Screen.ScreenSize = Me.Size

                If Not SubEntity Is Nothing Then
                    Try
                        ' The first save happens before calculations and validation; a failure
                        ' here is only logged and the steps below still run.
                        Me.SubEntity.Update()
                    Catch ex As Exception
                        Log.WriteToLog("There was an error saving the record.", ex, Log.DiagnosticLevel.ErrorLog)
                    End Try

                    ' Calculate the calculations associated with this sub-entity.
                    Dim calculations As List(Of Calculation) = MetadataManager.GetCalculations(CustomTable)
                    ' Each matching calculation is computed for this record and the main view is
                    ' refreshed after each one, so several matches refresh it several times.
                    For Each calc As Calculation In calculations
                        ' Do not check if calc about to calculate has any condition for doing so.
                        If calc.Relationship.ChildTable Is CustomTable Then
                            calc.Calculate(SubEntity)

                            MetadataManager.ActUI.CurrentView.RefreshView()
                        End If
                    Next

                    ' Run the script
                    If Not SuppressScripting Then
                        If Not ScreenScript Is Nothing Then
                            ' OnBeforeClose()
                            Try
                                Dim e0 As New ScriptOnBeforeCloseEventArgs("OK", False)
                                Me.ScreenScript.OnBeforeClose(e0)
                                ' A script that sets Cancel stops OK handling here: DialogResult
                                ' None keeps the dialog open, and validation, the second save and
                                ' closing the properties window are skipped.
                                If e0.Cancel Then
                                    Me.DialogResult = DialogResult.None
                                    Exit Sub
                                End If
                            Catch ex As Exception
                                Log.WriteToLog("There was an error running a script.", ex, Log.DiagnosticLevel.ErrorLog)
                            End Try
                        End If
                    End If

                    Try
                        ' Validation stops at the first control reporting an error; with three
                        ' controls where the second fails, the third is not validated.
                        For Each fld As Layout.ControlItem In Screen.Controls
                            If Not fld Is Nothing AndAlso Not fld.FieldControl Is Nothing Then
                                fld.FieldControl.PerformValidation()

                                If fld.FieldControl.HasError Then
                                    hasErrors = True
                                    Exit For
                                End If
                            End If
                        Next
                    Catch ex As Exception
                        Log.WriteToLog("There was an error checking if a control has an error set.", ex, Log.DiagnosticLevel.ErrorLog)
                        ' If checking throws, the record is treated as error-free and goes on to
                        ' the second save.
                        hasErrors = False
                    End Try

                    If Not hasErrors Then
                        Try
                            ' A failed second save keeps the form open by setting hasErrors and
                            ' clearing DialogResult.
                            Me.SubEntity.Update()
                        Catch ex As Exception
                            Log.WriteToLog("There was an error saving the record.", ex, Log.DiagnosticLevel.ErrorLog)
                            hasErrors = True
                            Me.DialogResult = DialogResult.None
                        End Try
                    Else
                        Me.DialogResult = DialogResult.None
                        MsgBox("You cannot save this record until you fix all errors.  Look for the red circle next to fields.", MsgBoxStyle.Information)
                    End If
                End If
            End If

            If Not Me.FieldProperties Is Nothing Then Me.FieldProperties.Close()

            ' The form closes only when neither validation nor the second save failed; browse
            ' users and forms without a record reach here with hasErrors False.
            If Not hasErrors Then Me.Close()

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Cancel closes the properties window and leaves design mode before giving the script a chance
    ''' to veto; if it vetoes, the form stays open in normal mode.
    ''' </summary>
    Protected Overrides Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not Me.FieldProperties Is Nothing Then Me.FieldProperties.Close()

        If DesignMode Then DesignMode = False

        ' Run the script
        If Not SuppressScripting Then
            If Not ScreenScript Is Nothing Then
                ' OnBeforeClose()
                Try
                    Dim e0 As New ScriptOnBeforeCloseEventArgs("Cancel", False)
                    Me.ScreenScript.OnBeforeClose(e0)
                    If e0.Cancel Then
                        Me.DialogResult = DialogResult.None
                        Exit Sub
                    End If
                Catch ex As Exception
                    Log.WriteToLog("There was an error running a script.", ex, Log.DiagnosticLevel.ErrorLog)
                End Try
            End If
        End If

        ' Each field control's value is reset on its own entity so edits made on this form are
        ' dropped before closing; grids, pictures and labels have no Field and are skipped.
        For Each fld As Layout.ControlItem In Screen.Controls
            If Not fld Is Nothing AndAlso Not fld.FieldControl Is Nothing Then
                If Not fld.Field Is Nothing Then fld.Field.ResetValue(fld.FieldControl.Entity)
            End If
        Next

        Close()
    End Sub

    Private Sub Table_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Table.DragDrop
        ' Only the first data format offered is read, so the drag source's primary format decides
        ' what was dropped.
        Dim data As Object = e.Data.GetData(e.Data.GetFormats(True)(0))

        Dim fld As Field = Nothing
        Dim rel As Relationship = Nothing

        ' Three payloads are accepted: a Field or Relationship object, as ScreenControl_MouseMoved
        ' sends, or a grid's selected rows, where the first row's list object is taken as the
        ' Field through a late-bound call.
        If data.GetType Is GetType(Field) Then
            fld = CType(data, Field)
        ElseIf data.GetType Is GetType(Relationship) Then
            rel = CType(data, Relationship)
        ElseIf data.GetType Is GetType(Infragistics.Win.UltraWinGrid.SelectedRowsCollection) AndAlso data.Count > 0 Then
            fld = data(0).ListObject
        End If

        If Not fld Is Nothing OrElse Not rel Is Nothing Then
            ' DragEventArgs carries screen coordinates; the returned point holds the column in X
            ' and the row in Y, each -1 when the drop lies beyond the last column or row.
            Dim cell As Point = GetRowColFromScreenCoords(e.X, e.Y)

            If Not fld Is Nothing Then
                ' Arguments are passed row first, then column. A drop beyond the grid on both axes
                ' gives -1, -1, which the add methods treat as automatic placement.
                AddFieldToScreen(fld, cell.Y, cell.X)
                UpdateLabelWidths(cell.X)
            ElseIf Not rel Is Nothing Then
                AddGridToScreen(rel, cell.Y, cell.X)
                UpdateLabelWidths(cell.X)
            End If

            ' Clears the highlight DragOver left on the target cell and restores each control's
            ' configured background.
            For Each c As Control In Table.Controls
                If c.GetType Is GetType(ACTFieldControl) Then
                    CType(c, ACTFieldControl).SetSelectedMode = False
                    CType(c, ACTFieldControl).BackColor = CType(c, ACTFieldControl).ControlItem.FieldBackgroundColor
                End If
            Next
        End If
    End Sub

    Private Sub Table_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Table.DragOver
        ' Drop targets are highlighted and accepted only in design mode; otherwise Effect is left
        ' untouched.
        If DesignMode Then
            Dim data As Object = e.Data.GetData(e.Data.GetFormats(True)(0))
            Dim fld As Field = Nothing
            Dim rel As Relationship = Nothing

            If data.GetType Is GetType(Field) Then
                fld = CType(data, Field)
            ElseIf data.GetType Is GetType(Relationship) Then
                rel = CType(data, Relationship)
            ElseIf data.GetType Is GetType(Infragistics.Win.UltraWinGrid.SelectedRowsCollection) AndAlso data.Count > 0 Then
                fld = data(0).ListObject
            End If

            If Not fld Is Nothing OrElse Not rel Is Nothing Then
                Dim cell As Point = GetRowColFromScreenCoords(e.X, e.Y)
                Dim c As ACTFieldControl = Nothing
                ' Negative coordinates mean the pointer is beyond the grid, so no target is
                ' highlighted.
                If cell.X >= 0 AndAlso cell.Y >= 0 Then c = Me.Table.GetControlFromPosition(cell.X, cell.Y)

                Dim ctl As Control
                Dim val As Object = Nothing
                ' All field controls are unhighlighted each time the pointer moves; any child that
                ' is not an ACTFieldControl is noted, and the last one found is removed from the
                ' table.
                For Each ctl In Me.Table.Controls
                    If ctl.GetType Is GetType(ACTFieldControl) Then
                        CType(ctl, ACTFieldControl).SetSelectedMode = False
                        CType(ctl, ACTFieldControl).BackColor = CType(ctl, ACTFieldControl).ControlItem.FieldBackgroundColor
                    Else
                        val = ctl
                    End If
                Next

                If Not val Is Nothing Then
                    Me.Table.Controls.Remove(CType(val, Control))
                End If

                If Not c Is Nothing Then
                    c.BackColor = Color.LightYellow
                End If
                ' Copy matches the effect offered by ScreenControl_MouseMoved.
                e.Effect = DragDropEffects.Copy
            End If
        End If
    End Sub

    Private Sub chkGridlines_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGridlines.CheckedChanged
        ' Takes effect at once; the DesignMode setter reapplies the same choice when design mode
        ' is entered.
        If chkGridlines.Checked Then Table.CellBorderStyle = TableLayoutPanelCellBorderStyle.Inset _
        Else Table.CellBorderStyle = TableLayoutPanelCellBorderStyle.None
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click

        ' Online help is used when a network is available, with the full guide for administrators
        ' and managers on a local database and the user-functions page for everyone else; without
        ' a network the PDF in the program folder is opened.
        If My.Computer.Network.IsAvailable Then
            ' Show the help from the web
            If (MetadataManager.IsUserAdministrator OrElse MetadataManager.IsUserManager) AndAlso Not MetadataManager.IsRemoteDatabase Then
                System.Diagnostics.Process.Start("http://www.vendor.example/products/designer/help/")
            Else
                System.Diagnostics.Process.Start("http://www.vendor.example/products/designer/help/User_Functions.htm")
            End If
        Else
            ' Show the help from the local folder
            Try
                ' A missing file surfaces as a Win32Exception from Process.Start; any other
                ' failure is reported as a likely missing PDF reader.
                System.Diagnostics.Process.Start(Globals.ProgramFilesFolder & "\DesignerHelp.pdf")
            Catch ex As System.ComponentModel.Win32Exception
                MsgBox("Unable to find file 'DesignerHelp.pdf'")
            Catch ex As Exception
                MsgBox("Unable to load the help file.  The help file is in PDF format.  If you do not have Adobe Acrobat Reader installed, please install it and try again")
            End Try
        End If
    End Sub

#End Region
#Region "Methods"

    ''' <summary>
    ''' Adds a relationship to the screen.
    ''' </summary>
    ''' <param name="relationship"></param>
    ''' <remarks></remarks>
    Public Sub AddGridToScreen(ByVal relationship As Relationship)
        ' -1, -1 asks the overload below for automatic placement.
        AddGridToScreen(relationship, -1, -1)
    End Sub

    ''' <summary>
    ''' Adds a grid to the screen in a specific row/col
    ''' </summary>
    ''' <param name="relationship"></param>
    ''' <param name="R"></param>
    ''' <param name="C"></param>
    ''' <remarks></remarks>
    Public Sub AddGridToScreen(ByVal relationship As Relationship, ByVal R As Integer, ByVal C As Integer)
        ' Automatic placement takes the first empty cell, trying columns 0 and 1 of each row from
        ' row 1 down, then any column; row 0 is never used. If columns 0 and 1 are full
        ' everywhere, the second pass picks the first empty cell further right. Grids get a 1 by 2
        ' span here but 1 by 1 when placed at a given cell.
        If R = -1 AndAlso C = -1 Then
            Dim gridAdded As Boolean = False
            For r1 As Integer = 1 To Table.RowCount - 1
                For c1 As Integer = 0 To Math.Min(1, Table.ColumnCount - 1)

                    If Not gridAdded AndAlso Table.GetControlFromPosition(c1, r1) Is Nothing Then

                        Log.WriteToLog("Adding a new grid to the screen: " & relationship.RelationshipName & " at " & r1 & ", " & c1, Log.DiagnosticLevel.InfoLog)
                        Me.Screen.AddControl(New Layout.ControlItem(relationship, New Layout.TableLayoutPosition(r1, c1, 1, 2), Screen))

                        gridAdded = True
                    End If
                Next
            Next

            For r1 As Integer = 1 To Table.RowCount - 1
                For c1 As Integer = 0 To Table.ColumnCount - 1

                    If Not gridAdded AndAlso Table.GetControlFromPosition(c1, r1) Is Nothing Then

                        Log.WriteToLog("Adding a new grid to the screen: " & relationship.RelationshipName & " at " & r1 & ", " & c1, Log.DiagnosticLevel.InfoLog)
                        Me.Screen.AddControl(New Layout.ControlItem(relationship, New Layout.TableLayoutPosition(r1, c1, 1, 2), Screen))

                        gridAdded = True
                    End If
                Next
            Next

            ' Reached only when both passes found no empty cell.
            If Not gridAdded Then MsgBox("A suitable location could not be found to add the new field.  You need to add more rows to this screen before you can add additional fields, or you need to rearrange your layout so that more fields can be added.  To do this, close the screen editor and then click on the Screen Properties hyperlink.", MsgBoxStyle.Information)

        Else
            Try
                ' Check to see if the relationship is already on the screen.  If it is, remove it.
                Dim origColumn As Integer = -1
                Dim origRow As Integer = -1
                Dim sourceField As ACTFieldControl = Nothing

                ' When the relationship is already shown, its current cell is remembered and its
                ' control taken out of the table so it can move; dropping it on its own cell ends
                ' here with nothing changed.
                If Screen.ContainsGrid(relationship) Then
                    For Each ctrl As Layout.ControlItem In Screen.Controls
                        If ctrl.Relationship Is relationship Then
                            origColumn = CType(ctrl.LayoutPosition, Layout.TableLayoutPosition).Column
                            origRow = CType(ctrl.LayoutPosition, Layout.TableLayoutPosition).Row

                            If origColumn = C AndAlso origRow = R Then Exit Sub

                            sourceField = CType(Table.GetControlFromPosition(origColumn, origRow), ACTFieldControl)
                            Table.Controls.Remove(sourceField)
                            Exit For
                        End If
                    Next
                End If

                ' An empty cell yields Nothing here.
                Dim targetField As ACTFieldControl = CType(Table.GetControlFromPosition(C, R), ACTFieldControl)

                If Not targetField Is Nothing Then

                    ' Dropping an on-screen grid onto an occupied cell swaps the two: each
                    ' ControlItem takes the other's cell and both controls are added there. A grid
                    ' at row 1, column 0 dropped on a field at row 3, column 1 sends the field to
                    ' (1,0) and the grid to (3,1).
                    If Not sourceField Is Nothing Then
                        CType(targetField.ControlItem.LayoutPosition, Layout.TableLayoutPosition).Row = origRow
                        CType(targetField.ControlItem.LayoutPosition, Layout.TableLayoutPosition).Column = origColumn

                        CType(sourceField.ControlItem.LayoutPosition, Layout.TableLayoutPosition).Row = R
                        CType(sourceField.ControlItem.LayoutPosition, Layout.TableLayoutPosition).Column = C

                        Table.Controls.Add(targetField, origColumn, origRow)
                        Table.Controls.Add(sourceField, C, R)
                    Else
                        ' A grid not yet on screen dropped onto an occupied cell is added to the
                        ' Screen at that cell without moving the occupant.
                        Screen.AddControl(New Layout.ControlItem(relationship, New Layout.TableLayoutPosition(R, C, 1, 1), Screen))
                    End If

                    Table.Visible = True
                    ' origColumn is still -1 when nothing moved, which UpdateLabelWidths ignores.
                    UpdateLabelWidths(origColumn)
                    UpdateLabelWidths(C)
                Else

                    ' Empty target: the existing grid moves there, or a new item is added for it.
                    If Not sourceField Is Nothing Then
                        CType(sourceField.ControlItem.LayoutPosition, Layout.TableLayoutPosition).Row = R
                        CType(sourceField.ControlItem.LayoutPosition, Layout.TableLayoutPosition).Column = C

                        Table.Controls.Add(sourceField, C, R)
                    Else
                        Screen.AddControl(New Layout.ControlItem(relationship, New Layout.TableLayoutPosition(R, C, 1, 1), Screen))
                    End If
                End If

            Catch ex As Exception
                Log.WriteToLog("", ex, Log.DiagnosticLevel.ErrorLog)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Adds the specified field to the screen.
    ''' </summary>
    ''' <param name="f"></param>
    ''' <remarks></remarks>
    Public Sub AddFieldToScreen(ByVal f As Field)
        ' -1, -1 asks for automatic placement, as with AddGridToScreen.
        AddFieldToScreen(f, -1, -1)
    End Sub

    ''' <summary>
    ''' Adds the specified field to the screen in a specific row/col
    ''' </summary>
    ''' <param name="f"></param>
    ''' <param name="R"></param>
    ''' <param name="C"></param>
    ''' <remarks></remarks>
    Private Sub AddFieldToScreen(ByVal f As Field, ByVal R As Integer, ByVal C As Integer)
        ' Same two-pass scan as AddGridToScreen, starting at row 1, but fields take a single cell.
        If R = -1 AndAlso C = -1 Then
            Dim fieldAdded As Boolean = False
            For r1 As Integer = 1 To Table.RowCount - 1
                For c1 As Integer = 0 To Math.Min(1, Table.ColumnCount - 1)

                    If Not fieldAdded AndAlso Table.GetControlFromPosition(c1, r1) Is Nothing Then

                        Log.WriteToLog("Adding a new field to the screen: " & f.DisplayName & " at " & r1 & ", " & c1, Log.DiagnosticLevel.InfoLog)
                        Me.Screen.AddControl(New Layout.ControlItem(f, New Layout.TableLayoutPosition(r1, c1, 1, 1), Screen))

                        fieldAdded = True
                    End If
                Next
            Next

            For r1 As Integer = 1 To Table.RowCount - 1
                For c1 As Integer = 0 To Table.ColumnCount - 1

                    If Not fieldAdded AndAlso Table.GetControlFromPosition(c1, r1) Is Nothing Then

                        Log.WriteToLog("Adding a new field to the screen: " & f.DisplayName & " at " & r1 & ", " & c1, Log.DiagnosticLevel.InfoLog)
                        Me.Screen.AddControl(New Layout.ControlItem(f, New Layout.TableLayoutPosition(r1, c1, 1, 1), Screen))

                        fieldAdded = True
                    End If
                Next
            Next

            If Not fieldAdded Then MsgBox("A suitable location could not be found to add the new field.  You need to add more rows to this screen before you can add additional fields, or you need to rearrange your layout so that more fields can be added.  To do this, close the screen editor and then click on the Screen Properties hyperlink.", MsgBoxStyle.Information)

        Else
            Try
                ' Check to see if the field is already on the screen.  If it is, remove it.
                Dim origColumn As Integer = -1
                Dim origRow As Integer = -1
                Dim sourceField As ACTFieldControl = Nothing

                ' Same move-or-swap rules as for grids: an on-screen field dropped on its own cell
                ' does nothing, on another control swaps places, and on an empty cell moves there.
                If Screen.ContainsField(f) Then
                    For Each ctrl As Layout.ControlItem In Screen.Controls
                        If ctrl.Field Is f Then
                            origColumn = CType(ctrl.LayoutPosition, Layout.TableLayoutPosition).Column
                            origRow = CType(ctrl.LayoutPosition, Layout.TableLayoutPosition).Row

                            If origColumn = C AndAlso origRow = R Then Exit Sub

                            sourceField = CType(Table.GetControlFromPosition(origColumn, origRow), ACTFieldControl)
                            Table.Controls.Remove(sourceField)
                            Exit For
                        End If
                    Next
                End If

                Dim targetField As ACTFieldControl = CType(Table.GetControlFromPosition(C, R), ACTFieldControl)

                If Not targetField Is Nothing Then

                    If Not sourceField Is Nothing Then
                        CType(targetField.ControlItem.LayoutPosition, Layout.TableLayoutPosition).Row = origRow
                        CType(targetField.ControlItem.LayoutPosition, Layout.TableLayoutPosition).Column = origColumn

                        CType(sourceField.ControlItem.LayoutPosition, Layout.TableLayoutPosition).Row = R
                        CType(sourceField.ControlItem.LayoutPosition, Layout.TableLayoutPosition).Column = C

                        Table.Controls.Add(targetField, origColumn, origRow)
                        Table.Controls.Add(sourceField, C, R)
                    Else
                        Screen.AddControl(New Layout.ControlItem(f, New Layout.TableLayoutPosition(R, C, 1, 1), Screen))
                    End If

                    Table.Visible = True
                    UpdateLabelWidths(origColumn)
                    UpdateLabelWidths(C)
                Else

                    If Not sourceField Is Nothing Then
                        CType(sourceField.ControlItem.LayoutPosition, Layout.TableLayoutPosition).Row = R
                        CType(sourceField.ControlItem.LayoutPosition, Layout.TableLayoutPosition).Column = C

                        Table.Controls.Add(sourceField, C, R)
                    Else
                        Screen.AddControl(New Layout.ControlItem(f, New Layout.TableLayoutPosition(R, C, 1, 1), Screen))
                    End If
                End If

            Catch ex As Exception
                Log.WriteToLog("", ex, Log.DiagnosticLevel.ErrorLog)
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Sets the width of the labels on the screen to
    ''' the width of the longest label in the column.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub UpdateLabelWidths(ByVal Column As Integer)
        Try
            ' Negative columns come from drops beyond the grid or from origColumn when nothing
            ' moved, and are ignored.
            If Column < 0 Then Exit Sub

            Dim g As Drawing.Graphics = Nothing
            ' Measuring needs a Graphics from the form; if the form is disposed or creation fails,
            ' label widths are left unchanged.
            If Not Me.IsDisposed Then
                Try
                    g = Me.CreateGraphics
                Catch ex As Exception
                End Try
            End If


            If Not g Is Nothing Then
                Dim Width As Integer = 0

                ' The first pass finds the widest visible label among controls in this column,
                ' skipping label-only items; an error on one control is ignored.
                For intRow As Integer = 0 To Table.RowCount - 1
                    Dim fieldControl = Table.GetControlFromPosition(Column, intRow)
                    If Not fieldControl Is Nothing AndAlso fieldControl.GetType Is GetType(ACTFieldControl) Then
                        Dim c As ACTFieldControl = Table.GetControlFromPosition(Column, intRow)
                        Try
                            If c Is Nothing OrElse c.IsDisposed OrElse c.ControlItem.IsLabel Then Continue For
                            ' Only controls whose ControlItem records this column are measured, so
                            ' a control reported here from a span starting elsewhere does not
                            ' count.
                            If CType(c.ControlItem.LayoutPosition, Layout.TableLayoutPosition).Column = Column And c.LabelVisible Then
                                ' Update longest label
                                Dim sz As SizeF = g.MeasureString(c.LabelText, c.LabelFont)
                                If sz.Width > Width Then
                                    Dim sz1 As SizeF = g.MeasureString(c.LabelText, c.LabelFont)
                                    ' MeasureString returns a fractional width; CInt rounds it, so
                                    ' 87.6 becomes 88.
                                    Width = CInt(sz1.Width)
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                Next

                ' The second pass gives each qualifying label the widest width plus 2 pixels, for
                ' example 90 when the widest measured 88, so the fields in the column line up.
                ' Unlike the first pass, it does not skip label-only items.
                For intRow As Integer = 0 To Table.RowCount - 1
                    Dim fieldControl = Table.GetControlFromPosition(Column, intRow)
                    If Not fieldControl Is Nothing AndAlso fieldControl.GetType Is GetType(ACTFieldControl) Then
                        Dim c As ACTFieldControl = Table.GetControlFromPosition(Column, intRow)
                        If Not c Is Nothing AndAlso Not c.IsDisposed Then
                            If CType(c.ControlItem.LayoutPosition, Layout.TableLayoutPosition).Column = Column AndAlso c.LabelVisible Then c.LabelWidth = Width + 2
                        End If
                    End If
                Next
                g.Dispose()
            End If
        Catch ex As Exception
            Log.WriteToLog("Error setting label widths.", ex, Log.DiagnosticLevel.ErrorLog)
        End Try

    End Sub

    ''' <summary>
    ''' Removes all items from the screen.  Prepares
    ''' the screen for unbinding.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UnloadScreen()
        ' Tears down what the Load handler built: stops listening to the Screen, detaches each
        ' field control's handlers, cleans up and disposes it, then clears and disposes the table
        ' itself.
        Table.SuspendLayout()

        RemoveHandler Screen.ControlAdded, AddressOf Screen_ControlAdded
        RemoveHandler Screen.ControlRemoved, AddressOf Screen_ControlRemoved

        ' Iterates over a copy because disposing a child removes it from Table.Controls, which
        ' would break enumeration of the live collection.
        For Each o As Object In New ArrayList(Table.Controls)

            Try
                If o.GetType Is GetType(ACTFieldControl) Then
                    Dim c As ACTFieldControl = CType(o, ACTFieldControl)
                    Dim ctrl As Layout.ControlItem = c.ControlItem
                    Dim posctrl As Layout.TableLayoutPosition = ctrl.LayoutPosition

                    RemoveHandler posctrl.RowSpanChanged, AddressOf ControlItem_RowSpanChanged
                    RemoveHandler posctrl.ColumnSpanChanged, AddressOf ControlItem_ColumnSpanChanged

                    RemoveHandler c.MouseDown, AddressOf ScreenControl_MouseDown
                    RemoveHandler c.MouseMove, AddressOf ScreenControl_MouseMoved
                    RemoveHandler c.FieldChanged, AddressOf ScreenControl_FieldChanged

                    c.CleanUp()
                    c.Dispose()
                    c = Nothing
                End If
            Catch ex As Exception
                Log.WriteToLog("There was an error unloading a control from the screen.", ex, Log.DiagnosticLevel.ErrorLog)
            End Try
        Next

        Table.Controls.Clear()
        Table.ResumeLayout()

        Table.Dispose()
        ' Setting Table to Nothing is what the span handlers test, so late span events do nothing.
        Table = Nothing

        GC.Collect()
    End Sub

    ''' <summary>
    ''' Sets the tab order for users based on the
    ''' screen display.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetTabOrder()
        ' Numbers TabIndex from 0 either row by row or column by column, following the Screen's
        ' tab order. With A at (column 0, row 0), B at (1, 0) and C at (0, 1), horizontal order
        ' gives A 0, B 1, C 2, and the other order gives A 0, C 1, B 2.
        Dim f As Integer = 0
        Dim controlsAdded As New ArrayList()

        If Screen.TabOrder = WelvoVia.Designer.Layout.Screen.TabOrderType.Horizontal Then
            For row As Integer = 0 To Table.RowCount
                For cc As Integer = 0 To Table.ColumnCount
                    Dim ctrl As Control = Table.GetControlFromPosition(cc, row)
                    ' The list keeps a control covering several cells from being numbered again at
                    ' each of them.
                    If Not ctrl Is Nothing AndAlso Not controlsAdded.Contains(ctrl) Then
                        ctrl.TabIndex = f
                        controlsAdded.Add(ctrl)
                        f += 1
                    End If
                Next
            Next
        Else
            For cc As Integer = 0 To Table.ColumnCount
                For row As Integer = 0 To Table.RowCount
                    Dim ctrl As Control = Table.GetControlFromPosition(cc, row)
                    If Not ctrl Is Nothing AndAlso Not controlsAdded.Contains(ctrl) Then
                        ctrl.TabIndex = f
                        controlsAdded.Add(ctrl)
                        f += 1
                    End If
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Finds the row that the given control is in.
    ''' </summary>
    ''' <param name="Control"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetRow(ByVal Control As Control) As Integer

        ' Searches column by column and returns the row of the first cell holding the control; a
        ' control not found yields 0, the same as row 0.
        For C As Integer = 0 To Table.ColumnCount
            For R As Integer = 0 To Table.RowCount
                If Table.GetControlFromPosition(C, R) Is Control Then
                    Return R
                End If
            Next
        Next

        Return 0
    End Function

    ''' <summary>
    ''' Finds the column that the given control is in.
    ''' </summary>
    ''' <param name="Control"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetColumn(ByVal Control As Control) As Integer

        ' Same scan as GetRow; a control not found yields column 0.
        For C As Integer = 0 To Table.ColumnCount
            For R As Integer = 0 To Table.RowCount
                If Table.GetControlFromPosition(C, R) Is Control Then
                    Return C
                End If
            Next
        Next

        Return 0
    End Function

    ''' <summary>
    ''' Sets the row column and position of the field
    ''' controls according to the current layout.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetControlItemPositions()
        Dim controlsAdded As New ArrayList()
        ' Walks the table row by row and writes each field control's first-seen cell into its
        ' ControlItem's position, so the Screen definition matches the live table after a move.
        For R As Integer = 0 To Table.RowCount
            For C As Integer = 0 To Table.ColumnCount
                Dim c1 = Table.GetControlFromPosition(C, R)
                If Not c1 Is Nothing AndAlso c1.GetType Is GetType(ACTFieldControl) Then
                    Dim ctrlField As ACTFieldControl = Table.GetControlFromPosition(C, R)
                    ' The list stops later cells of a spanned control from overwriting its first
                    ' cell.
                    If Not ctrlField Is Nothing AndAlso Not controlsAdded.Contains(ctrlField) Then
                        CType(ctrlField.ControlItem.LayoutPosition, Layout.TableLayoutPosition).Row = R
                        CType(ctrlField.ControlItem.LayoutPosition, Layout.TableLayoutPosition).Column = C
                        controlsAdded.Add(ctrlField)
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Replaces the text in a display item and returns
    ''' the controls to add to the table.
    ''' </summary>
    ''' <param name="ControlItem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetNewScreenControl(ByVal ControlItem As Layout.ControlItem) As ACTFieldControl
        ' Get the control
        If Not ControlItem.Field Is Nothing Then

            ' Setup the control for the field
            Dim fieldControl As New ACTFieldControl
            ' Checks Field, then Relationship, then picture, then label, and the first match wins.
            ' A relationship without a child table, or an item of none of these kinds, yields
            ' Nothing, which Screen_ControlAdded skips. The entity is assigned even when it is
            ' Nothing, and every control built starts 200 wide.
            fieldControl.ControlItem = ControlItem

            ' Field and grid controls receive the entity list only when a record is set; picture
            ' and label controls receive it either way.
            If Not SubEntity Is Nothing Then fieldControl.EntityList = Me.SubEntityList
            fieldControl.Entity = SubEntity
            fieldControl.Field = ControlItem.Field
            fieldControl.Width = 200
            fieldControl.Name = ControlItem.Field.DisplayName

            ' Add a tooltip for the field control
            Dim tt As New ToolTip
            tt.SetToolTip(fieldControl, ControlItem.Field.FieldDescriptor.DisplayName)

            Return fieldControl

        ElseIf Not ControlItem.Relationship Is Nothing Then

            If Not ControlItem.Relationship.ChildTable Is Nothing Then

                Dim fieldControl As New ACTFieldControl
                fieldControl.ControlItem = ControlItem
                If Not SubEntity Is Nothing Then fieldControl.EntityList = Me.SubEntityList
                fieldControl.Entity = SubEntity
                fieldControl.Relationship = ControlItem.Relationship
                fieldControl.Width = 200
                fieldControl.Name = ControlItem.Relationship.RelationshipName

                Return fieldControl

            End If

        ElseIf ControlItem.IsPicture Then

            Dim fieldControl As New ACTFieldControl
            fieldControl.ControlItem = ControlItem
            If Not SubEntity Is Nothing Then fieldControl.EntityList = Me.SubEntityList
            fieldControl.EntityList = Me.SubEntityList
            fieldControl.Entity = SubEntity
            fieldControl.Width = 200
            fieldControl.Image = ControlItem.Picture

            Return fieldControl

        ElseIf ControlItem.IsLabel Then

            Dim fieldControl As New ACTFieldControl
            fieldControl.ControlItem = ControlItem
            If Not SubEntity Is Nothing Then fieldControl.EntityList = Me.SubEntityList
            fieldControl.EntityList = Me.SubEntityList
            fieldControl.Entity = SubEntity
            fieldControl.Width = 200
            fieldControl.LabelText = ControlItem.LabelText

            Return fieldControl

        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Gets the row and column from a given 
    ''' set of screen coordinates.
    ''' </summary>
    ''' <param name="X"></param>
    ''' <param name="Y"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetRowColFromScreenCoords(ByVal X As Integer, ByVal Y As Integer) As Point
        ' Walks rows then columns, adding each height or width to a running edge that starts at
        ' the table's top-left on screen; the first index whose edge lies past the point wins.
        ' With 30-high rows starting at screen Y 100, Y = 145 passes 130 and falls under 160,
        ' giving row 1.
        Dim Column As Integer = -1
        Dim Row As Integer = -1

        ' The table's display origin is converted with the form's PointToScreen and the table's
        ' own offset inside the form is added, giving its top edge on screen.
        Dim yPos As Integer = Me.PointToScreen(Table.DisplayRectangle.Location).Y + Table.Bounds.Y
        For R As Integer = 0 To Table.GetRowHeights.Length - 1
            yPos += Table.GetRowHeights(R)
            If Y < yPos Then
                Row = R
                Exit For
            End If
        Next

        Dim xPos As Integer = Me.PointToScreen(Table.DisplayRectangle.Location).X + Table.Bounds.X
        For C As Integer = 0 To Table.GetColumnWidths.Length - 1
            xPos += Table.GetColumnWidths(C)
            If X < xPos Then
                Column = C
                Exit For
            End If
        Next

        ' X holds the column and Y the row, the reverse of the row-first argument order of the add
        ' methods.
        Return New Point(Column, Row)
    End Function

#End Region
#Region "Classes"

    ''' <summary>
    ''' Application-wide message filter installed only while the form is in design mode. It turns
    ''' arrow keys into layout edits on the selected control: plain arrows move it a cell, Shift
    ''' changes its size and Control changes its span.
    ''' </summary>
    Public Class KeyboardMessageFilter
        Implements IMessageFilter

        Private Const WM_KEYDOWN As Int32 = &H100

        ''' <summary>
        ''' Back-reference set when the filter is installed and cleared when it is removed.
        ''' </summary>
        Public sef As SubEntityForm

        ' Filters out a message before it is dispatched.
        Function PreFilterMessage(ByRef m As System.Windows.Forms.Message) As Boolean Implements System.Windows.Forms.IMessageFilter.PreFilterMessage

            ' With nothing selected every message passes through untouched.
            If sef.CurrentlySelectedControl Is Nothing Then Return False

            Dim value As Int32 = m.Msg

            Select Case value
                Case WM_KEYDOWN

                    ' For WM_KEYDOWN the WParam holds the virtual-key code, which matches the Keys
                    ' values tested for the arrows.
                    Select Case m.WParam.ToInt32
                        Case Keys.Up
                            ' ModifierKeys must equal exactly one modifier; Shift and Control held
                            ' together fall to Case Else and move the control.
                            Select Case Control.ModifierKeys
                                Case Keys.Shift
                                    ' Reduce the height of the control
                                    Dim ctrl As Layout.ControlItem = Me.sef.CurrentlySelectedControl
                                    ' Shift with Up or Down changes the stored height by 28, and
                                    ' with Left or Right the stored width by 5.
                                    ctrl.FieldControlHeight -= 28
                                Case Keys.Control
                                    With CType(Me.sef.CurrentlySelectedControl.LayoutPosition, Layout.TableLayoutPosition)
                                        ' Control with an arrow changes the stored span; the form
                                        ' applies span changes to the table through its
                                        ' RowSpanChanged and ColumnSpanChanged handlers.
                                        .RowSpan -= 1
                                    End With
                                Case Else
                                    ' Plain arrows call the same handlers as the on-screen move
                                    ' buttons.
                                    sef.btnFieldUp_Click(Nothing, Nothing)
                            End Select

                        Case Keys.Down
                            Select Case Control.ModifierKeys
                                Case Keys.Shift
                                    ' Increase the height of the control
                                    Dim ctrl As Layout.ControlItem = Me.sef.CurrentlySelectedControl
                                    ctrl.FieldControlHeight += 28
                                Case Keys.Control
                                    With CType(Me.sef.CurrentlySelectedControl.LayoutPosition, Layout.TableLayoutPosition)
                                        .RowSpan += 1
                                    End With
                                Case Else
                                    sef.btnFieldDown_Click(Nothing, Nothing)
                            End Select

                        Case Keys.Left
                            Select Case Control.ModifierKeys
                                Case Keys.Shift
                                    ' Reduce the width of the control
                                    Dim ctrl As Layout.ControlItem = Me.sef.CurrentlySelectedControl
                                    ctrl.FieldControlWidth -= 5
                                Case Keys.Control
                                    With CType(Me.sef.CurrentlySelectedControl.LayoutPosition, Layout.TableLayoutPosition)
                                        .ColumnSpan -= 1
                                    End With
                                Case Else
                                    sef.btnFieldLeft_Click(Nothing, Nothing)
                            End Select
                        Case Keys.Right
                            Select Case Control.ModifierKeys
                                Case Keys.Control
                                    With CType(Me.sef.CurrentlySelectedControl.LayoutPosition, Layout.TableLayoutPosition)
                                        .ColumnSpan += 1
                                    End With
                                Case Keys.Shift
                                    ' Increase the width of the control
                                    Dim ctrl As Layout.ControlItem = Me.sef.CurrentlySelectedControl
                                    ctrl.FieldControlWidth += 5
                                Case Else
                                    sef.btnFieldRight_Click(Nothing, Nothing)
                            End Select

                    End Select
            End Select

            ' Returning False on every path lets the key message continue to the focused control
            ' as well.
            Return False
        End Function
    End Class

#End Region
End Class
