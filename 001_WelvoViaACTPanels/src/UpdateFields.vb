' Shows a dialog that applies one change to a list of Act! activity, opportunity or history
' records in a single step and then saves each record. On load, the field list is filled with the
' editable fields of the record type of the first object. Picking a field decides which of three
' stacked input groups is shown: text, date or user. On OK, every object is changed according to
' the visible group and saved. The Stage class wraps an opportunity stage so that the stage combo
' shows a readable name.
Imports Act.Framework
Imports Act.Framework.ComponentModel
Imports Act.Framework.Activities
Imports Act.Framework.Opportunities
Imports Act.Framework.Histories
Imports Act.Framework.Users
Imports System.Windows.Forms
Imports System.Reflection

Public Class UpdateFields
    Inherits BaseDialog
    ''' <summary>
    ''' Created on first read, so Objects never returns Nothing. It must be filled before the form
    ''' loads, because the load handler and GetObjectType read it.
    ''' </summary>
    Private _Objects As ArrayList
    Property Objects() As ArrayList
        Get
            If _Objects Is Nothing Then
                _Objects = New ArrayList
            End If
            Return _Objects
        End Get
        Set(ByVal Value As ArrayList)
            _Objects = Value
        End Set
    End Property
    ''' <summary>
    ''' Compared with each listed field's Name, not its DisplayName. When a field matches, it is
    ''' selected on load.
    ''' </summary>
    Private _DefaultFieldName As String = ""
    Property DefaultFieldName() As String
        Get
            Return _DefaultFieldName
        End Get
        Set(ByVal Value As String)
            _DefaultFieldName = Value
        End Set
    End Property

    ''' <summary>
    ''' Wraps a process stage for the text combo. The combo's DisplayMember is cleared when a field
    ''' is picked, so it shows ToString, such as "Sales - Proposal". The OK handler reads Stage back
    ''' from the selected item.
    ''' </summary>
    Private Class Stage
        Private _Stage As Act.Framework.Opportunities.Stage
        Public Sub New(ByVal processStage As Act.Framework.Opportunities.Stage)
            _Stage = processStage
        End Sub
        Public ReadOnly Property Stage() As Act.Framework.Opportunities.Stage
            Get
                Return _Stage
            End Get
        End Property
        Public Overrides Function ToString() As String
            If Not _Stage Is Nothing Then
                Return _Stage.Process.Name & " - " & _Stage.Name
            Else
                Return ""
            End If
        End Function
    End Class
    ''' <summary>
    ''' The three input groups share one position, so only one can be visible at a time. The field
    ''' picked in lstFields decides which one that is.
    ''' </summary>
    Private Sub UpdateFields_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.grpCharacter.Top = 6
        Me.grpCharacter.Left = 189
        Me.grpDate.Top = 6
        Me.grpDate.Left = 189
        Me.grpUsers.Top = 6
        Me.grpUsers.Left = 189

        Me.lstFields.Sorted = True

        'add fields to lstFields
        If Not Objects Is Nothing AndAlso Objects.Count > 0 Then
            ' The descriptor set comes from the type of the first object only. For any other type
            ' the list stays empty and the dialog has nothing to edit.
            Dim fds() As ComponentModel.DBFieldDescriptor = Nothing
            If GetObjectType() = Globals.ComponentTypes.Activity Then
                fds = Globals.ACTApp.Activities.GetFieldDescriptors()
            ElseIf GetObjectType() = Globals.ComponentTypes.Opportunity Then
                fds = Globals.ACTApp.Opportunities.GetFieldDescriptors()
            ElseIf GetObjectType() = Globals.ComponentTypes.History Then
                fds = Globals.ACTApp.Histories.GetFieldDescriptors
            Else
                Return
            End If

            If Not fds Is Nothing Then
                Me.lstFields.DisplayMember = "DisplayName"
                For Each fd As Act.Framework.ComponentModel.DBFieldDescriptor In fds
                    ' A field is listed only if it has a display name and can be written, or is
                    ' the opportunity stage view field, which is read-only but set through the
                    ' Stage property. Its type must also be one of the values cast from 1, 10 or
                    ' 12, and it must not be on the forbidden list.
                    If fd.DisplayName <> "" Then
                        If Not fd.IsReadOnly OrElse fd.Name = "VWT_OPPORTUNITY_STAGE_PROCESS.STAGE" Then
                            If (fd.ACTFieldType = CType(1, Act.Framework.Database.FieldDataType)) OrElse (fd.ACTFieldType = CType(10, Act.Framework.Database.FieldDataType)) OrElse fd.ACTFieldType = CType(12, Act.Framework.Database.FieldDataType) Then
                                If Not IsOnForbiddenList(fd) Then
                                    Me.lstFields.Items.Add(fd)
                                End If
                            End If
                        End If
                    End If
                Next
            End If

            ' Selecting the item raises SelectedIndexChanged, which shows the right input group. A
            ' name with no match leaves nothing selected.
            If DefaultFieldName <> "" Then
                For Each fd As ComponentModel.DBFieldDescriptor In Me.lstFields.Items
                    If fd.Name = DefaultFieldName Then
                        Me.lstFields.SelectedItem = fd
                        Exit For
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Hides fields that the dialog must not edit. Activity and opportunity fields are matched by
    ''' Name, but history fields by DisplayName. A record type with no case falls through and
    ''' returns False.
    ''' </summary>
    Private Function IsOnForbiddenList(ByVal fd As ComponentModel.DBFieldDescriptor) As Boolean
        Select Case GetObjectType()
            Case Globals.ComponentTypes.Activity
                Select Case fd.Name
                    Case "OccurEndTime", "OccurTime", "StartTime"
                        Return True
                    Case "Type"
                        Return True
                End Select
            Case Globals.ComponentTypes.Opportunity
                Select Case fd.Name
                    Case "Creator", "Associates"
                        Return True
                    Case "Contact", "Company"
                        Return True
                    Case "CreateDate", "EditDate"
                        Return True
                    Case "GrossMargin"
                        Return True
                    Case "ProcessName"
                        Return True
                    Case "ProductNames", "ProductTotal", "WeightedTotal"
                        Return True
                    Case "Source"
                        Return True
                End Select
            Case Globals.ComponentTypes.History
                Select Case fd.DisplayName
                    Case "HistoryTypeID", "Regarding & Details"
                        Return True
                    Case "Creation Date", "Created By"
                        Return True
                    Case "Edited by", "Edit Date"
                        Return True
                    Case "File Type", "File Extension"
                        Return True
                    Case "Date Modified"
                        Return True
                    Case "Name", "Path", "Attachment"
                        Return True
                    Case "Contact", "Group/Company"
                        Return True
                End Select
        End Select
        Return False
    End Function
    ''' <summary>
    ''' Uses an exact type match on the first object, so a subclass matches none of the cases.
    ''' Objects must hold at least one item. Every object is later cast to the type found here.
    ''' </summary>
    Private Function GetObjectType() As Globals.ComponentTypes
        Dim type As Globals.ComponentTypes

        If Objects(0).GetType Is GetType(Act.Framework.Activities.Activity) Then
            type = Globals.ComponentTypes.Activity
        ElseIf Objects(0).GetType Is GetType(Act.Framework.Opportunities.Opportunity) Then
            type = Globals.ComponentTypes.Opportunity
        ElseIf Objects(0).GetType Is GetType(Act.Framework.Histories.History) Then
            type = Globals.ComponentTypes.History
        Else
            ' -1 matches no enum case that the callers check, so the load handler returns early
            ' and the other Select blocks do nothing.
            Return CType(-1, Globals.ComponentTypes)
        End If

        Return type
    End Function

    ''' <summary>
    ''' Each call enables all three options again and restores the editable combo style. This clears
    ''' the locks that the Status, Stage and Priority cases set for an earlier selection.
    ''' </summary>
    Private Sub SetCharacterGroupVisible(ByVal Visible As Boolean)
        Me.grpCharacter.Visible = Visible

        Me.optCharAdd.Enabled = True
        Me.optCharRemove.Enabled = True
        Me.optCharReplace.Enabled = True

        Me.txtCharText.DropDownStyle = ComboBoxStyle.DropDown
    End Sub
    Private Sub lstFields_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstFields.SelectedIndexChanged
        SetCharacterGroupVisible(False)
        Me.grpDate.Visible = False
        Me.grpUsers.Visible = False

        ' An empty DisplayMember makes the combo show each item's ToString, which the Stage
        ' wrapper and the plain Status strings need. The Priority and picklist cases set their own
        ' member again.
        Me.txtCharText.DisplayMember = ""

        If GetSelectedField.ACTFieldType = CType(1, Act.Framework.Database.FieldDataType) Then
            If GetObjectType() = Globals.ComponentTypes.Opportunity AndAlso GetSelectedField.Name = "Manager" Then
                ' The user list is filled only once. Later selections reuse it.
                If Me.lstUsers.Items.Count = 0 Then
                    Me.lstUsers.DisplayMember = "DisplayName"
                    For Each actUser As Act.Framework.Users.User In Globals.ACTUsers
                        Me.lstUsers.Items.Add(actUser)
                    Next
                End If

                Me.grpUsers.Visible = True
            ElseIf GetObjectType() = Globals.ComponentTypes.Opportunity AndAlso GetSelectedField.Name = "Status" Then
                ' The OK handler stores SelectedIndex as the status, so the order of these four
                ' items decides the value written: Open gives 0 and Inactive gives 3.
                Me.txtCharText.Items.Clear()
                Me.txtCharText.Items.Add("Open")
                Me.txtCharText.Items.Add("Won")
                Me.txtCharText.Items.Add("Lost")
                Me.txtCharText.Items.Add("Inactive")

                SetCharacterGroupVisible(True)
                Me.optCharAdd.Enabled = False
                Me.optCharRemove.Enabled = False
                Me.txtCharText.DropDownStyle = ComboBoxStyle.DropDownList
            ElseIf GetObjectType() = Globals.ComponentTypes.Opportunity AndAlso (GetSelectedField.Name = "Stage" OrElse GetSelectedField.Name = "VWT_OPPORTUNITY_STAGE_PROCESS.STAGE") Then
                Me.txtCharText.Items.Clear()
                ' Lists every stage of every process, so a stage from any process can be chosen.
                ' Add and Remove are disabled because only Replace makes sense for a single
                ' choice.
                For Each process As Act.Framework.Opportunities.Process In Globals.ACTApp.StageManager.Processes
                    For Each processStage As Act.Framework.Opportunities.Stage In process.Stages
                        Me.txtCharText.Items.Add(New Stage(processStage))
                    Next
                Next
                SetCharacterGroupVisible(True)
                Me.optCharAdd.Enabled = False
                Me.optCharRemove.Enabled = False
                Me.txtCharText.DropDownStyle = ComboBoxStyle.DropDownList
            ElseIf GetObjectType() = Globals.ComponentTypes.History AndAlso GetSelectedField.DisplayName = "Record Manager" Then
                If Me.lstUsers.Items.Count = 0 Then
                    Me.lstUsers.DisplayMember = "DisplayName"
                    For Each actUser As Act.Framework.Users.User In Globals.ACTUsers
                        Me.lstUsers.Items.Add(actUser)
                    Next
                End If
                Me.grpUsers.Visible = True
            ElseIf GetObjectType() = Globals.ComponentTypes.Activity AndAlso GetSelectedField.Name = "Priority" Then
                Me.txtCharText.Items.Clear()
                Me.txtCharText.DisplayMember = "Name"

                For Each priority As Act.Framework.Activities.ActivityPriority In Globals.ACTApp.Activities.GetActivityPriorities(True)
                    Me.txtCharText.Items.Add(priority)
                Next

                SetCharacterGroupVisible(True)
                Me.optCharAdd.Enabled = False
                Me.optCharRemove.Enabled = False
                Me.txtCharText.DropDownStyle = ComboBoxStyle.DropDownList
            Else
                ' Fields of this type with no special case use their picklist as suggestions. The
                ' combo is limited to those items only when the field's PickListAttribute says so.
                ' With no picklist, the combo stays free text.
                Dim picklist As Act.Framework.PickLists.PickList = Globals.ACTApp.PickLists.GetPickList(GetSelectedField)
                Me.txtCharText.Items.Clear()
                If Not picklist Is Nothing Then
                    Me.txtCharText.DisplayMember = "Value"
                    For Each pli As Act.Framework.PickLists.PickListItem In picklist.Items
                        Me.txtCharText.Items.Add(pli)
                    Next
                Else
                End If
                SetCharacterGroupVisible(True)
                If Not picklist Is Nothing Then
                    If CType(GetSelectedField.Attributes(GetType(Act.Framework.Database.PickListAttribute)), Act.Framework.Database.PickListAttribute).IsLimitToList Then
                        Me.txtCharText.DropDownStyle = ComboBoxStyle.DropDownList
                    End If
                End If
            End If
        Else
            SetCharacterGroupVisible(False)
        End If

        ' The date group is chosen separately, after the character case, so fields of types 10 and
        ' 12 get the date inputs.
        If GetSelectedField.ACTFieldType = CType(10, Act.Framework.Database.FieldDataType) Or GetSelectedField.ACTFieldType = CType(12, Act.Framework.Database.FieldDataType) Then
            Me.grpDate.Visible = True
        Else
            Me.grpDate.Visible = False
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        ' Starts False for each click and is shared by the date and save error prompts. After the
        ' user answers Yes once, the remaining objects fail silently.
        Dim DontShowErrorMessages As Boolean
        Dim ts As New TimeSpan

        ' If there are no objects or no field is selected, nothing is changed and the dialog still
        ' closes with OK.
        If Me.Objects.Count > 0 Then
            If Not GetSelectedField() Is Nothing Then
                For Each Obj As Object In Me.Objects
                    'do required field work here
                    If Me.grpCharacter.Visible Then
                        If GetObjectType() = Globals.ComponentTypes.Opportunity AndAlso GetSelectedField.Name = "Status" Then
                            CType(Obj, Opportunity).Status = Me.txtCharText.SelectedIndex
                        ElseIf GetObjectType() = Globals.ComponentTypes.Opportunity AndAlso (GetSelectedField.Name = "Stage" OrElse GetSelectedField.Name = "VWT_OPPORTUNITY_STAGE_PROCESS.STAGE") Then
                            With CType(Obj, Opportunity)
                                If Not Me.txtCharText.SelectedItem Is Nothing Then
                                    .Stage = CType(Me.txtCharText.SelectedItem, Stage).Stage
                                End If
                            End With
                        ElseIf GetObjectType() = Globals.ComponentTypes.Activity AndAlso GetSelectedField.Name = "Priority" Then
                            CType(Obj, Activity).Priority = Me.txtCharText.SelectedItem
                        Else
                            ' For a free text field, Add appends the text: "abc" with "x" becomes
                            ' "abcx". Replace overwrites the whole value.
                            If Me.optCharReplace.Checked Then
                                GetSelectedField.SetValue(Obj, Me.txtCharText.Text)
                            ElseIf Me.optCharAdd.Checked Then
                                GetSelectedField.SetValue(Obj, GetSelectedField.GetValue(Obj) & Me.txtCharText.Text)
                            ElseIf Me.optCharRemove.Checked Then
                                Dim val As String = GetSelectedField.GetValue(Obj)
                                ' Removes every occurrence of the text, not just the first, and
                                ' the match is case-sensitive. An empty field stays empty and an
                                ' empty text removes nothing.
                                Dim newval As String = Replace(val, Me.txtCharText.Text, "")
                                GetSelectedField.SetValue(Obj, newval)
                            End If
                        End If
                    ElseIf Me.grpDate.Visible Then
                        ' Records the activity's length before its date changes, so the end time
                        ' can be moved with it during the save step.
                        If GetObjectType() = Globals.ComponentTypes.Activity Then
                            ts = CType(Obj, Activity).EndTime.Subtract(CType(Obj, Activity).StartTime)
                        End If

                        ' With Relative checked, the amount is added in the chosen unit. For
                        ' example, 2 with Day turns a 9:00 value into 9:00 two days later. A
                        ' negative amount moves the date back.
                        If Me.optRelative.Checked Then
                            If IsNumeric(Me.txtAmount.Text) Then
                                Try
                                    Dim curDate As Date = GetSelectedField.GetValue(Obj)
                                    Dim newDate As Date
                                    If Me.optHour.Checked Then
                                        newDate = curDate.AddHours(Me.txtAmount.Text)
                                    ElseIf Me.optDay.Checked Then
                                        newDate = curDate.AddDays(Me.txtAmount.Text)
                                    ElseIf Me.optMonth.Checked Then
                                        newDate = curDate.AddMonths(Me.txtAmount.Text)
                                    End If
                                    GetSelectedField.SetValue(Obj, newDate)
                                Catch ex As Exception
                                    If Not DontShowErrorMessages Then
                                        If MsgBox("An error occured while trying to update the date.  Do you want to suppress future errors?", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical) = MsgBoxResult.Yes Then
                                            DontShowErrorMessages = True
                                        End If
                                    End If
                                End Try
                            Else
                                ' The amount is the same for every object, so this branch runs for
                                ' the first object before anything is changed or saved.
                                ' DialogResult None keeps the dialog open so the user can correct
                                ' the amount.
                                MsgBox("There is an invalid value in the Amount field.")
                                Me.DialogResult = Windows.Forms.DialogResult.None
                                Return
                            End If
                        ElseIf Me.optFixedDate.Checked Then
                            ' Only the date comes from the calendar. The hour, minute and second
                            ' are kept from the current value, so 14:30 stays 14:30 on the new
                            ' day.
                            Try
                                Dim curDate As Date = GetSelectedField.GetValue(Obj)
                                GetSelectedField.SetValue(Obj, New Date(Me.Calendar.SelectionStart.Year, Me.Calendar.SelectionStart.Month, Me.Calendar.SelectionStart.Day, curDate.Hour, curDate.Minute, curDate.Second))
                            Catch ex As Exception
                                If Not DontShowErrorMessages Then
                                    If MsgBox("An error occured while trying to update the date.  Do you want to suppress future errors?", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical) = MsgBoxResult.Yes Then
                                        DontShowErrorMessages = True
                                    End If
                                End If
                            End Try
                        End If
                    ElseIf Me.grpUsers.Visible Then
                        Select Case GetObjectType()
                            Case Globals.ComponentTypes.Opportunity
                                Select Case GetSelectedField.Name
                                    Case "Manager"
                                        CType(Obj, Opportunity).SetManager(CType(Me.lstUsers.SelectedItem, User), Globals.ACTApp)
                                End Select
                            Case Globals.ComponentTypes.History
                                Select Case GetSelectedField.DisplayName
                                    Case "Record Manager"
                                        CType(Obj, History).ManageUserID = CType(Me.lstUsers.SelectedItem, User).ID
                                End Select
                        End Select
                    End If

                    'save the object
                    Try
                        ' This save step runs for every object, even when its edit failed and the
                        ' error was caught above.
                        Select Case GetObjectType()
                            Case Globals.ComponentTypes.Activity
                                ' Restores the original length after a date change. For example, a
                                ' 9:00 to 10:30 activity whose start date moves still ends 1:30
                                ' after its new start. This is skipped when the end date itself
                                ' was edited.
                                If Me.grpDate.Visible AndAlso GetSelectedField.Name <> "OccurEndDate" Then
                                    With CType(Obj, Activity)
                                        .EndTime = .StartTime.Add(ts)
                                    End With
                                End If

                                CType(Obj, Activity).Update()
                            Case Globals.ComponentTypes.Opportunity
                                ' Opportunity records are saved through a non-public instance
                                ' Update method found by reflection. If that method is not found,
                                ' the opportunity is left unsaved and no error is shown.
                                Dim mi As MethodInfo = GetType(Opportunity).GetMethod("Update", BindingFlags.Instance Or BindingFlags.NonPublic)
                                If Not mi Is Nothing Then
                                    mi.Invoke(Obj, New Object() {})
                                End If
                            Case Globals.ComponentTypes.History
                                CType(Obj, History).Update()
                        End Select
                    Catch ex As Exception
                        If Not DontShowErrorMessages Then
                            If MsgBox("An error occured while trying to update the object.  Do you want to suppress future errors?" & vbCrLf & vbCrLf & ex.ToString(), MsgBoxStyle.YesNo Or MsgBoxStyle.Critical) = MsgBoxResult.Yes Then
                                DontShowErrorMessages = True
                            End If
                        End If
                    End Try

                Next
            End If
        End If
        ' Closes the dialog as OK after the loop, even when some objects failed and those errors
        ' were suppressed.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Function GetSelectedField() As ComponentModel.DBFieldDescriptor
        Return Me.lstFields.SelectedItem
    End Function

    ''' <summary>
    ''' Relative mode edits the amount and unit inputs and turns off the calendar.
    ''' optFixedDate_CheckedChanged does the reverse.
    ''' </summary>
    Private Sub optRelative_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optRelative.CheckedChanged
        Me.Calendar.Enabled = False

        Me.optDay.Enabled = True
        Me.optMonth.Enabled = True
        Me.txtAmount.Enabled = True
        Me.pnlRelative.Visible = True
    End Sub

    Private Sub optFixedDate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optFixedDate.CheckedChanged
        Me.optDay.Enabled = False
        Me.optMonth.Enabled = False
        Me.txtAmount.Enabled = False

        Me.Calendar.Enabled = True
        Me.pnlRelative.Visible = False
    End Sub

End Class
