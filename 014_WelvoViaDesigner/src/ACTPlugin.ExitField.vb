' The exit-field handler of 014's ACTPlugin (its other members are 003's ACTPlugin, which builds):
' ACTPlugin.SetFieldHandlers attaches it to the Leave event of the detail views' field editors.
Partial Public Class ACTPlugin

    ''' <summary>
    ''' Runs the exit-field script for the field the user just left. It takes the current record
    ''' from the view name, and the field descriptor and new value from the editor control. It ends
    ''' early when the stored value is unchanged, then looks up the field's script by table and runs
    ''' it through IExitFieldScript.
    ''' </summary>
    Private Sub ACTUI_ExitField(ByVal sender As Object, ByVal e As System.EventArgs)
        ' handles variables leaving from a control
        If MetadataManager Is Nothing Then Exit Sub
        If MetadataManager.ActUI Is Nothing Then Exit Sub
        If MetadataManager.ActUI.CurrentViewName Is Nothing Then Exit Sub

        Dim CurrentEntity As Object = Nothing

        ' View names are matched by lower-cased substring in the order contact, company, group, so
        ' a view named "Contact Detail" takes the current contact.
        If LCase(MetadataManager.ActUI.CurrentViewName).Contains("contact") Then
            CurrentEntity = MetadataManager.ActUI.ApplicationState.CurrentContact
        ElseIf LCase(MetadataManager.ActUI.CurrentViewName).Contains("company") Then
            CurrentEntity = MetadataManager.ActUI.ApplicationState.CurrentCompany
        ElseIf LCase(MetadataManager.ActUI.CurrentViewName).Contains("group") Then
            CurrentEntity = MetadataManager.ActUI.ApplicationState.CurrentGroup
        ElseIf LCase(MetadataManager.ActUI.CurrentViewName).Contains("opportunity") Then
        End If

        ' A view name that sets no entity leaves CurrentEntity as Nothing, and there is no record
        ' to read the old value from.
        If CurrentEntity Is Nothing Then Exit Sub

        Dim OldValue As Object = Nothing
        Dim NewValue As Object = Nothing
        Dim CurrentMutableEntityFieldDescriptor As Act.Framework.MutableEntities.MutableEntityFieldDescriptor = Nothing
        Dim fieldControl As Control = Nothing

        ' Define if the control is a date type for conversion
        Dim IsDateType = True

        Try

            ' Date editors sit inside a pick-list control, so the descriptor comes from the
            ' parent. Parse throws on text that is not a date, and the Catch below turns that into
            ' an early exit.
            If sender.GetType().Name = "ActUIUltraCalendarCombo" Then
                fieldControl = CType(sender, Control).Parent
                CurrentMutableEntityFieldDescriptor = CType(fieldControl, Act.UI.PickList.BasePickListControl).MutableEntityFieldDescriptor

                NewValue = System.DateTime.Parse(CType(sender, Control).Text)
            ElseIf sender.GetType().Name = "DatePicker" Then
                fieldControl = CType(sender, Control).Parent
                CurrentMutableEntityFieldDescriptor = CType(fieldControl, Act.UI.PickList.BasePickListControl).MutableEntityFieldDescriptor

                NewValue = System.DateTime.Parse(CType(sender, Control).Text)
            ElseIf sender.GetType.IsAssignableFrom(GetType(Act.Framework.ComponentModel.ContactCheckBox)) Then
                ' A check box is the field control itself and carries its own contact descriptor.
                ' IsDateType False makes the unchanged test further down not apply to check boxes.
                fieldControl = CType(sender, Control)
                IsDateType = False

                CurrentMutableEntityFieldDescriptor = CType(fieldControl, Act.Framework.ComponentModel.ContactCheckBox).ContactFieldDescriptor

                NewValue = CType(sender, Act.Shared.Windows.Forms.ActCheckBox).Checked

            ElseIf sender.GetType.IsAssignableFrom(GetType(Act.Framework.ComponentModel.CompanyCheckBox)) Then
                fieldControl = CType(sender, Control)
                IsDateType = False

                CurrentMutableEntityFieldDescriptor = CType(fieldControl, Act.Framework.ComponentModel.CompanyCheckBox).CompanyFieldDescriptor
                NewValue = CType(sender, Act.Shared.Windows.Forms.ActCheckBox).Checked

            ElseIf sender.GetType.IsAssignableFrom(GetType(Act.Framework.ComponentModel.GroupCheckBox)) Then
                fieldControl = CType(sender, Control)
                IsDateType = False

                CurrentMutableEntityFieldDescriptor = CType(fieldControl, Act.Framework.ComponentModel.GroupCheckBox).GroupFieldDescriptor
                NewValue = CType(sender, Act.Shared.Windows.Forms.ActCheckBox).Checked

            ElseIf sender.GetType.IsAssignableFrom(GetType(Act.Shared.Windows.Forms.ActTextBox)) Then
                ' Text boxes are nested two levels inside the pick-list control, hence
                ' Parent.Parent. That grandparent supplies both the descriptor and the name stored
                ' in LastExitedField.
                fieldControl = CType(sender, Control).Parent.Parent
                NewValue = CType(sender, Control).Text


                CurrentMutableEntityFieldDescriptor = CType(fieldControl, Act.UI.PickList.BasePickListControl).MutableEntityFieldDescriptor
            ElseIf sender.GetType Is GetType(Act.Shared.Windows.Forms.GenericComboBox) Then
                ' For combo boxes the direct parent is the pick-list control, used both as
                ' fieldControl and as the descriptor source.
                fieldControl = CType(sender, Control).Parent
                CurrentMutableEntityFieldDescriptor = CType(CType(sender, Act.Shared.Windows.Forms.GenericComboBox).Parent, Act.UI.PickList.BasePickListControl).MutableEntityFieldDescriptor
                NewValue = CType(sender, Control).Text
            Else

                ' Control type not supported -- exit
                Exit Sub
            End If

        Catch generalEx As Exception
            ' Any cast or parse failure clears all three values, so the Nothing check that follows
            ' ends the handler without running a script.
            Log.WriteToLog("Problem checking main entity field changed event.", generalEx, Log.DiagnosticLevel.ErrorLog, 0, False)
            fieldControl = Nothing
            CurrentMutableEntityFieldDescriptor = Nothing
            NewValue = Nothing
        End Try

        'If mutable entity or control are nothing then just leave
        If CurrentMutableEntityFieldDescriptor Is Nothing OrElse fieldControl Is Nothing Then Exit Sub

        Try
            ' Reading the field from this entity may raise ArgumentException; the handler then
            ' ends quietly.
            OldValue = CurrentMutableEntityFieldDescriptor.GetValue(CurrentEntity)
        Catch err As ArgumentException
            Exit Sub
        End Try

        ' Check entity value for phone number.  If they are the same value then exit

        If Not OldValue Is Nothing AndAlso OldValue.GetType.IsAssignableFrom(GetType(Act.Framework.Phones.PhoneNumber)) Then
            ' Phone fields hold a PhoneNumber object, so the editor's text is compared with its
            ' RawNumber rather than with the object's ToString.
            If CType(sender, Control).Text = CType(OldValue, Act.Framework.Phones.PhoneNumber).RawNumber Then Exit Sub
        Else

            ' Values are compared as strings, so text "5" matches a stored integer 5, and two
            ' Nothing values also count as unchanged. Any exception here, such as from DBNull,
            ' also ends the handler.
            Try

                ' If throughout the process the values are the same meaning that they
                ' were not changed then we should exit
                If IsDateType AndAlso ((NewValue Is Nothing AndAlso OldValue Is Nothing) OrElse _
                    (Not NewValue Is Nothing AndAlso Not OldValue Is Nothing AndAlso NewValue.ToString() = OldValue.ToString())) Then

                    Exit Sub

                End If

            Catch err As Exception
                'exit whole process. All DBNull through equal exceptions
                Exit Sub
            End Try
        End If

        ' LastExitedField is set before the script lookup, so it changes even when no script is
        ' found or the script fails.
        Dim activeScriptControlName As String = fieldControl.Name
        LastExitedField = activeScriptControlName

        Dim acFScript As Scripting.Script = Nothing
        ' The script is chosen by the descriptor's table name, not by the view. The descriptor is
        ' mapped through ATM for the matching entity type. A table name matching none of the four
        ' leaves acFScript Nothing, and nothing runs.
        If CurrentMutableEntityFieldDescriptor.TableName.ToUpper.Contains("CONTACT") Then
            acFScript = MetadataManager.ScriptManager.Script(MetaDataManager.ATM(MetaDataManager.EntityTypes.Contact).FieldDescriptor(CurrentMutableEntityFieldDescriptor))
        ElseIf CurrentMutableEntityFieldDescriptor.TableName.ToUpper.Contains("COMPANY") Then
            acFScript = MetadataManager.ScriptManager.Script(MetaDataManager.ATM(MetaDataManager.EntityTypes.Company).FieldDescriptor(CurrentMutableEntityFieldDescriptor))
        ElseIf CurrentMutableEntityFieldDescriptor.TableName.ToUpper.Contains("GROUP") Then
            acFScript = MetadataManager.ScriptManager.Script(MetaDataManager.ATM(MetaDataManager.EntityTypes.Group).FieldDescriptor(CurrentMutableEntityFieldDescriptor))
        ElseIf CurrentMutableEntityFieldDescriptor.TableName.ToUpper.Contains("OPPORTUNITY") Then
            acFScript = MetadataManager.ScriptManager.Script(MetaDataManager.ATM(MetaDataManager.EntityTypes.Opportunity).FieldDescriptor(CurrentMutableEntityFieldDescriptor))
        End If

        ' Scripts triggered by the Screen event are not run on field exit.
        If Not acFScript Is Nothing AndAlso acFScript.TriggerEvent <> Scripting.ScriptManager.Events.Screen Then

            ' Nothing from GetIExitFieldScript means there is no class to run, and the handler
            ' finishes without a call.
            Dim acScriptClass As IExitFieldScript = MetadataManager.ScriptManager.GetIExitFieldScript(acFScript)

            ' Ensure class is derived
            If Not acScriptClass Is Nothing Then
                Try
                    ' The event args pass the original sender, the pick-list or check-box control,
                    ' and the descriptor. Script errors are logged and not passed on to whatever
                    ' raised the Leave event.
                    acScriptClass.Run(New ExitFieldScriptRunEventArgs(sender, fieldControl, CurrentMutableEntityFieldDescriptor))
                Catch err As Exception
                    Log.WriteToLog("There was an error running a script.", err, Log.DiagnosticLevel.ErrorLog)
                End Try
            End If
        End If


    End Sub

End Class
