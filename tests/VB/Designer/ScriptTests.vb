Imports WelvoVia.Designer

''' <summary>
''' Scripts written in the script editor (from its template), compiled at run time by the
''' VB compiler, and run by the Designer on ACT! events, screen events and field exits, behind the
''' licence check (the test sets the edition by its own call).
''' </summary>
Public Class ScriptTests

    ''' <summary>The editor's text with Code put in before the class's last line, as the user types it.</summary>
    Private Shared Sub Write(ByVal Editor As Form, ByVal Code As String)
        ' DesignerDialogs.Find looks up the editor's TextBox named Editor.
        Dim box As TextBox = DesignerDialogs.Find(Of TextBox)(Editor, "Editor")
        ' The code goes before the last End Class so it lands inside the template's class. If
        ' there is no End Class, LastIndexOf gives -1 and Substring throws.
        Dim at As Integer = box.Text.LastIndexOf("End Class")
        ' For example, "Class X" & vbCrLf & "End Class" becomes "Class X", a line break, Code, a
        ' line break, then "End Class".
        box.Text = box.Text.Substring(0, at) & Code & vbCrLf & box.Text.Substring(at)
    End Sub

    ''' <summary>The Entity Manager's Scripts panel (ManageScripts) as its tree node shows it, with Action done on it.</summary>
    Private Shared Sub OnScriptsPanel(ByVal s As DesignerSession, ByVal Action As Action(Of ManageScripts))
        ' The panel is hosted in a form, as its tree node shows it, and Using disposes both the
        ' panel and the form after Action.
        Using host As New PanelHost, panel As New ManageScripts(CType(s.MetadataManager, MetaDataManager))
            host.Controls.Add(panel)
            ' Show creates the panel's controls before Action drives them.
            host.Show()
            Action(panel)
        End Using
    End Sub

    ''' <summary>
    ''' Writes Code in the editor and clicks OK; returns the compiler's errors that the editor lists
    ''' while it stays open (it is then closed here).
    ''' </summary>
    Private Shared Function Compile(ByVal Editor As Form, ByVal Code As String) As List(Of String)
        Write(Editor, Code)
        Dim closed As Boolean
        ' Closing is taken as the sign of a clean compile, since a failed compile keeps the editor
        ' open with its error list.
        AddHandler Editor.FormClosed, Sub() closed = True
        DesignerDialogs.OK(Editor)
        ' A closed editor means no errors, so an empty list is returned.
        If closed Then Return New List(Of String)
        ' Each listed error becomes its item's text, then " @", then its first sub-item's text.
        Dim errors As List(Of String) = DesignerDialogs.Find(Of ListView)(Editor, "ListView1").Items.Cast(Of ListViewItem).Select(Function(i) i.Text & " @" & i.SubItems(1).Text).ToList
        ' The editor is closed here so that the dialog run can finish.
        Editor.Close()
        Return errors
    End Function

    ''' <summary>The editor was shown and its script compiled with no error.</summary>
    Private Shared Sub Compiled(ByVal Errors As List(Of String))
        ' Nothing means the ScriptEditor handler never ran, and the message then says "no editor";
        ' otherwise the message lists the errors.
        Assert.True(Errors IsNot Nothing AndAlso Errors.Count = 0, If(Errors Is Nothing, "no editor", String.Join(vbLf, Errors)))
    End Sub

    ''' <summary>Adds a global script through the Scripts panel's Add link and writes Code in its editor; returns the errors listed.</summary>
    Private Shared Function AddGlobalScript(ByVal s As DesignerSession, ByVal Name As String, ByVal Code As String) As List(Of String)
        Dim d As New DesignerDialogs
        ' Stays Nothing unless the editor is shown, which Compiled reports.
        Dim errors As List(Of String) = Nothing
        ' Handlers are registered before the run: the ScriptEditor handler compiles Code, and the
        ' one Answer adds supplies the name.
        d.Add("ScriptEditor", Sub(f) errors = Compile(f, Code))
        Answer(d, Name)
        ' The Add link first asks for a name in the input box, then opens the editor on the new
        ' script.
        d.Run(s, Sub() OnScriptsPanel(s, Sub(p) DesignerDialogs.Click(p, "lnkAddGlobalScript")))
        Return errors
    End Function

    Private Class PanelHost
        Inherits Form
    End Class

    ''' <summary>Answers the input box (a plain Form) with Text.</summary>
    Private Shared Sub Answer(ByVal d As DesignerDialogs, ByVal Text As String)
        d.Add("Form", Sub(f)
                          ' The input box is expected to hold exactly one TextBox.
                          f.Controls.OfType(Of TextBox).Single.Text = Text
                          DesignerDialogs.OK(f)
                      End Sub)
    End Sub

    Private Shared Function Contact(ByVal s As DesignerSession, ByVal Id As String) As Act.Framework.Contacts.Contact
        ' The contact is looked up by its id; Single requires exactly one match.
        Return s.App.ActFramework.Contacts.GetContactsByID(Nothing, New Guid(Id)).Single
    End Function

    <Fact>
    Public Sub TheGlobalScriptWrittenInTheEditorRunsWhenTheCurrentContactChanges()
        Using s As New DesignerSession
            s.LogOn("Admin", "admin", "Standard")
            ' The generated class name drops the parentheses; the script is still found by it.
            Compiled(AddGlobalScript(s, "Contact Watch (2)", "Public Overrides Sub CurrentContactChanged(ByVal Contact As Contact)" & vbCrLf &
                                     "  If Contact IsNot Nothing Then SetValue(Contact, ""Title"", ""Seen by the script"", UpdateComponent:=True)" & vbCrLf & "End Sub"))
            ' The dialog run must have caught no errors.
            Assert.Empty(s.Errors)

            ' Setting CurrentContact raises the script's CurrentContactChanged, which writes
            ' Title.
            s.App.ApplicationState.CurrentContact = Contact(s, "10000000-0000-0000-0000-000000000002")
            ' The contact is read again from the framework, so the stored Title is the one
            ' checked.
            Assert.Equal("Seen by the script", Contact(s, "10000000-0000-0000-0000-000000000002").Fields("Title", False))
        End Using
    End Sub

    <Fact>
    Public Sub AScriptWithASyntaxErrorShowsTheCompilersMessageAndKeepsItsOldText()
        Using s As New DesignerSession
            s.LogOn("Admin", "admin", "Standard")
            ' A compiler message containing "expected" must be among the listed errors.
            Assert.Contains(AddGlobalScript(s, "Broken", "Public Sub Broken(" & vbCrLf & "End Sub"), Function(e) e.Contains("expected"))
            ' The script keeps the text it had (the template), and no assembly is made.
            Dim mm As MetaDataManager = CType(s.MetadataManager, MetaDataManager)
            ' The script exists under its name even though its code failed to compile.
            Dim script As Scripting.Script = mm.ScriptManager.Scripts.Single(Function(x) x.Name = "Broken")
            Assert.DoesNotContain("Sub Broken", script.SourceCode)
            ' No script compiled, so the script manager holds no assembly.
            Assert.Null(mm.ScriptManager.Assembly)
        End Using
    End Sub

    <Fact>
    Public Sub AScreenScriptWrittenFromTheRecordFormSetsAFieldWhenTheFormLoads()
        Using p As New RecordProjects
            Dim s As DesignerSession = p.Session
            ' The new project is linked to this contact; at the end, the saved rows are read for
            ' it.
            s.App.ApplicationState.CurrentContact = p.Contact("Brown")
            ' The list view shows a CSEDataGrid, and its Add button opens the record form.
            p.Projects.ShowListView = True
            s.Run(Sub() s.App.ExecuteCommand("act-ui://com.act/application/menu/View/Projects"))
            Dim grid As CSEDataGrid = CType(s.App.CurrentView, Control).Controls.OfType(Of CSEDataGrid).Single
            ' btnAdd is a non-public property, so it is read by reflection.
            Dim add As ToolStripItem = CType(grid.GetType.GetProperty("btnAdd", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(grid), ToolStripItem)
            Dim errors As List(Of String) = Nothing
            ' The record form's Script Editor button opens the screen's script; the form is then cancelled.
            s.Run(Sub() add.PerformClick(), Sub(f)
                                                If TypeOf f Is SubEntityForm Then
                                                    f.BeginInvoke(Sub()
                                                                      ' The form's Script Editor button is raised first;
                                                                      ' Cancel then closes the form, so this pass saves no
                                                                      ' record.
                                                                      DesignerDialogs.Raise(DesignerDialogs.Find(Of Button)(f, "btnEditScript"), "OnClick", EventArgs.Empty)
                                                                      CType(f.CancelButton, Button).PerformClick()
                                                                  End Sub)
                                                ElseIf TypeOf f Is ScriptEditor Then
                                                    ' The compiled OnLoad handler sets Budget to 99 on
                                                    ' the form.
                                                    f.BeginInvoke(Sub() errors = Compile(f, "Public Overrides Sub OnLoad(ByVal e As ScriptOnLoadEventArgs)" & vbCrLf & "  Me(""Budget"") = 99" & vbCrLf & "End Sub"))
                                                End If
                                            End Sub)
            ' errors stays Nothing if the editor never opened.
            Compiled(errors)
            ' A new record's form runs the script as it loads, and shows the value it sets.
            Dim shown As String = Nothing
            s.Run(Sub() add.PerformClick(), Sub(f)
                                                If TypeOf f IsNot SubEntityForm Then Return
                                                f.BeginInvoke(Sub()
                                                                  ' Budget's text is read before anything is typed, so
                                                                  ' the 99 can only come from the OnLoad script.
                                                                  shown = RecordTests.Cells(f).Single(Function(c) c.Field IsNot Nothing AndAlso c.Field.DisplayName = "Budget").InputControl.Text
                                                                  Dim cell As ACTFieldControl = RecordTests.Cells(f).Single(Function(c) c.Field IsNot Nothing AndAlso c.Field.DisplayName = "Project Name")
                                                                  Dim box As NuPicklistControl = CType(cell.InputControl, NuPicklistControl)
                                                                  ' A name is typed into the picklist's text box,
                                                                  ' after giving it focus, so that OK saves the
                                                                  ' record.
                                                                  box.TextBox.Focus()
                                                                  box.TextBox.Text = "Bridge"
                                                                  CType(f.AcceptButton, Button).PerformClick()
                                                              End Sub)
                                            End Sub)
            Assert.Empty(s.Errors)
            Assert.Equal("99", shown)
            ' The rows linked to the contact; Single expects just the one project saved.
            Dim saved = p.Projects.GetRows(p.Contact("Brown"), CType(Nothing, Act.Shared.Collections.SortCriteria()))
            ' The saved Budget must be the decimal 99.
            Assert.Equal(99D, CDec(p.Field("Budget").GetValue(saved.Single)))
        End Using
    End Sub

    <Fact>
    Public Sub AFieldExitScriptRunsWhenTheFieldIsLeftOnTheContactDetailView()
        Using s As New DesignerSession
            s.LogOn("Admin", "admin", "Standard")
            Dim mm As MetaDataManager = CType(s.MetadataManager, MetaDataManager)
            ' The contact entity's Title field, taken from the metadata.
            Dim title As Designer.Field = mm.ATM(MetaDataManager.EntityTypes.Contact).GetField("Title")
            ' As Define Custom Tables' "OnChange Script" link makes the field's script and opens it in the editor.
            Dim script As New Scripting.Script(mm) With {.Field = title, .TriggerEvent = Scripting.ScriptManager.Events.ExitField}
            mm.ScriptManager.AddScript(script)
            Dim d As New DesignerDialogs
            Dim errors As List(Of String) = Nothing
            d.Add("ScriptEditor", Sub(f) errors = Compile(f, "Public Overrides Sub FieldChanged(ByVal ACTControl As Act.UI.PickList.BasePickListControl, ByVal SubControl As System.Windows.Forms.Control, ByVal FieldDescriptor As Act.Framework.ComponentModel.DBFieldDescriptor)" & vbCrLf &
                                                             "  SetValue(CurrentContact, ""Referred By"", ""Title was "" & SubControl.Text, UpdateComponent:=True)" & vbCrLf & "End Sub"))
            ' The editor is shown modally inside d.Run, so the registered ScriptEditor handler
            ' answers it.
            d.Run(s, Sub()
                         Dim editor As New ScriptEditor(mm)
                         editor.Script = script
                         editor.ShowDialog()
                     End Sub)
            Compiled(errors)

            ' ACT!'s contact detail view shows the Title field in its field control; a layout change
            ' makes the Designer hook the view's fields again, and the control stays when the contact changes.
            s.App.ApplicationState.CurrentContact = Contact(s, "10000000-0000-0000-0000-000000000001")
            s.Run(Sub() s.App.ShowView("Act.UI.IContactDetailView"))
            s.App.ApplicationState.ChangeLayout(New Act.UI.LayoutDesigner.LayoutFileInfo("Contact.lay", Act.UI.LayoutDesigner.LayoutType.Contact))
            s.Run(Sub()
                      s.App.ApplicationState.CurrentContact = Contact(s, "10000000-0000-0000-0000-000000000002")
                      s.App.RefreshView()
                  End Sub)
            ' The Title control is found in PanelDetail by the field descriptor's name, as a
            ' direct child only.
            Dim box As Control = s.App.Controls.Find("PanelDetail", True)(0).Controls.Find(CType(title.FieldDescriptor, Act.Framework.ComponentModel.DBFieldDescriptor).Name, False).Single
            Dim combo As Control = box.Controls.OfType(Of Act.Shared.Windows.Forms.GenericComboBox).Single
            combo.Text = "Chief Tester"
            ' Leaving the combo fires the exit script, which writes "Title was " plus the combo's
            ' text into Referred By of the current contact.
            s.Run(Sub() DesignerDialogs.Raise(combo, "OnLeave", EventArgs.Empty))
            Assert.Empty(s.Errors)
            ' The current contact is the one set before RefreshView.
            Assert.Equal("Title was Chief Tester", Contact(s, "10000000-0000-0000-0000-000000000002").Fields("Referred By", False))
        End Using
    End Sub

    <Fact>
    Public Sub AGlobalScriptSavedInTheMetadataIsCompiledAndRunAtTheNextLogon()
        Using s As New DesignerSession
            s.LogOn("Admin", "admin", "Standard")
            ' An AfterLogon handler does not run in this logon; the assert below confirms it.
            Compiled(AddGlobalScript(s, "Logon", "Public Overrides Sub AfterLogon()" & vbCrLf &
                                     "  SetValue(ACTFwk.Contacts.GetContactsByID(Nothing, New Guid(""10000000-0000-0000-0000-000000000003""))(0), ""Title"", ""Logged on as "" & ACTFwk.CurrentUser.DisplayName, UpdateComponent:=True)" & vbCrLf & "End Sub"))
            Dim mm As MetaDataManager = CType(s.MetadataManager, MetaDataManager)
            ' Saving the metadata to its file lets the next logon load and compile the script.
            s.Run(Sub() mm.Save(mm.MetadataFile, "AutoSave"))
            Assert.DoesNotContain("Logged on", CStr(Contact(s, "10000000-0000-0000-0000-000000000003").Fields("Title", False)))
            s.LogOff()

            ' At this logon the saved script is compiled and its AfterLogon runs, writing "Logged
            ' on as " plus the new user's display name.
            s.LogOn("Maria", "manager", "Standard")
            Assert.Empty(s.Errors)
            Assert.Equal("Logged on as Maria Lopez", Contact(s, "10000000-0000-0000-0000-000000000003").Fields("Title", False))
        End Using
    End Sub

    <Fact>
    Public Sub AGlobalScriptGetsTheHistoryThatACTCreates()
        Using s As New DesignerSession
            s.LogOn("Admin", "admin", "Standard")
            Compiled(AddGlobalScript(s, "History Watch", "Public Overrides Sub HistoryCreated(ByVal History As Act.Framework.Histories.History)" & vbCrLf &
                                     "  SetValue(CurrentContact, ""Title"", ""History: "" & History.Regarding, UpdateComponent:=True)" & vbCrLf & "End Sub"))

            Dim brown As Act.Framework.Contacts.Contact = Contact(s, "10000000-0000-0000-0000-000000000002")
            s.App.ApplicationState.CurrentContact = brown
            ' CreateHistory raises the script's HistoryCreated, whose Regarding text goes into the
            ' current contact's Title.
            s.App.ActFramework.Histories.CreateHistory(brown, Guid.Empty, Nothing, False, Now, Now, "Called about the roof", "")
            Assert.Equal("History: Called about the roof", Contact(s, "10000000-0000-0000-0000-000000000002").Fields("Title", False))
        End Using
    End Sub

    <Fact>
    Public Sub ADoubleClickOnAScriptsRowSelectorOrNameCellOpensThatScript()
        Using s As New DesignerSession
            s.LogOn("Admin", "admin", "Standard")
            ' Empty code leaves the template, which still compiles.
            Compiled(AddGlobalScript(s, "First", ""))
            Compiled(AddGlobalScript(s, "Second", ""))
            Dim opened As New List(Of String)
            Dim kept As New List(Of String)
            Dim d As New DesignerDialogs
            d.Add("ScriptEditor", Sub(f)
                                      ' The name of each script opened is recorded, in the order
                                      ' the editors appear.
                                      Dim script As Scripting.Script = CType(f, ScriptEditor).Script
                                      opened.Add(script.Name)
                                      ' A change, then Cancel clicked where the footer shows it: the editor closes and the script keeps its text.
                                      Write(f, "' not kept")
                                      Dim cancel As Button = CType(f.CancelButton, Button)
                                      ' GetChildAtPoint at the button's centre returns the control
                                      ' actually on top there; the cast fails if that is not a
                                      ' Button.
                                      CType(cancel.Parent.GetChildAtPoint(New Point(cancel.Left + cancel.Width \ 2, cancel.Top + cancel.Height \ 2)), Button).PerformClick()
                                      ' Read after Cancel, the source must not contain the written
                                      ' line.
                                      kept.Add(script.SourceCode)
                                  End Sub)
            d.Run(s, Sub() OnScriptsPanel(s, Sub(p)
                                                 Dim view As DataGridView = DesignerDialogs.Find(Of Infragistics.Win.UltraWinGrid.UltraGrid)(p, "grdScripts").Controls.OfType(Of DataGridView).Single
                                                 Application.DoEvents() ' the grid shows its rows
                                                 ' On the second row's selector.
                                                 Dim selector As Rectangle = view.GetCellDisplayRectangle(-1, 1, False)
                                                 ' A click count of 2 makes this a double click, two
                                                 ' pixels inside the selector.
                                                 DesignerDialogs.Raise(view, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, selector.X + 2, selector.Y + 2, 0))
                                                 ' On the first row's Name cell: the first click puts it in edit mode, its text box takes the second.
                                                 Dim name As Integer = view.Columns.Cast(Of DataGridViewColumn).Single(Function(c) c.HeaderText = "Name").Index
                                                 view.CurrentCell = view(name, 0)
                                                 ' The cell click puts the cell in edit mode, which
                                                 ' creates the EditingControl used next.
                                                 DesignerDialogs.Raise(view, "OnCellClick", New DataGridViewCellEventArgs(name, 0))
                                                 DesignerDialogs.Raise(view.EditingControl, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 2, 2, 0))
                                             End Sub))
            ' The selector opened Second first, then the Name cell opened First.
            Assert.Equal({"Second", "First"}, opened)
            Assert.DoesNotContain(kept, Function(c) c.Contains("not kept"))
        End Using
    End Sub

    <Fact>
    Public Sub TheScriptsPanelDeletesTheSelectedGlobalScriptOnceConfirmed()
        Using s As New DesignerSession
            s.LogOn("Admin", "admin", "Standard")
            Compiled(AddGlobalScript(s, "Old One", ""))
            Dim mm As MetaDataManager = CType(s.MetadataManager, MetaDataManager)
            ' Scripts(Events.ACT) lists the global scripts; only Old One is there.
            Assert.Equal({"Old One"}, mm.ScriptManager.Scripts(Scripting.ScriptManager.Events.ACT).Select(Function(x) x.Name))

            ' Stays -1 unless the panel action ran, so a skipped action fails the count check.
            Dim left As Integer = -1
            s.Run(Sub() OnScriptsPanel(s, Sub(p)
                                              Dim grid As Infragistics.Win.UltraWinGrid.UltraGrid = DesignerDialogs.Find(Of Infragistics.Win.UltraWinGrid.UltraGrid)(p, "grdScripts")
                                              Application.DoEvents() ' the grid shows its rows
                                              grid.Rows(0).Selected = True
                                              DesignerDialogs.Click(p, "lnkDeleteScript")
                                              left = grid.Rows.Count
                                          End Sub), Answer:=DialogResult.Yes)
            Assert.Equal({"Are you sure you want to delete the selected scripts?"}, s.Messages)
            Assert.Equal(0, left)
            ' The script is gone from the script manager as well as from the grid.
            Assert.Empty(mm.ScriptManager.Scripts(Scripting.ScriptManager.Events.ACT))
        End Using
    End Sub

End Class
