Imports WelvoVia.Designer

''' <summary>
''' On the "Projects" table (RecordProjects) behind the licence check: the record form's
''' opportunity and activity lookup fields with their button's menus; the screen designer's
''' gridlines and save link.
''' </summary>
Public Class LookupFieldTests

    ''' <summary>
    ''' A lookup field on the Projects screen to the ACT! entity, made the way DefineRelationships
    ''' makes it, and a new project in the record form (its cell of the field in Cell).
    ''' </summary>
    Private Shared Function NewProjectWith(ByVal p As RecordProjects, ByVal Entity As MetaDataManager.EntityTypes, ByVal Name As String, ByVal DisplayField As String, ByRef Cell As ACTFieldControl) As SubEntityForm
        p.Session.Run(Sub() p.Manager.CreateNewRelationship(Name, Entity, Entity.ToString, "Projects", Name, DisplayField, "Project Details"))
        Assert.Empty(p.Session.Errors)
        p.Screen.AddControl(New Layout.ControlItem(p.Field(Name), New Layout.TableLayoutPosition(2, 0, 1, 1), p.Screen))
        Dim form As SubEntityForm = FieldControlTests.NewProject(p)
        Cell = FieldControlTests.Cell(form, Name)
        Return form
    End Function

    ''' <summary>Picks the item of this text in the LookupForm.</summary>
    Private Shared Function Lookup(ByVal Text As String, ByVal Picked As Action(Of Object)) As Action(Of Form)
        Return Sub(f)
                   If TypeOf f IsNot LookupForm Then Return
                   Dim list As ListBox = CType(f.Controls.Find("lstRecords", True)(0), ListBox)
                   list.SelectedIndex = list.FindStringExact(Text)
                   Picked(list.SelectedItem)
                   CType(f.AcceptButton, Button).PerformClick()
               End Sub
    End Function

    ''' <summary>
    ''' Clicks the field's button and the item of this text in the menu it shows, with OnForm
    ''' answering the windows the item opens. (Mono's menu runs its own loop, where timers don't
    ''' tick: a thread has the form take the item and close the menu; the item is clicked when
    ''' the button's click has returned.)
    ''' </summary>
    Private Shared Sub Choose(ByVal p As RecordProjects, ByVal Cell As ACTFieldControl, ByVal Item As String, Optional ByVal OnForm As Action(Of Form) = Nothing)
        Const All As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public
        Dim form As Form = Cell.FindForm, chosen As MenuItem = Nothing
        Dim take As Action = Sub()
                                 Dim tracker As Object = GetType(Control).GetProperty("ActiveTracker", All).GetValue(form)
                                 If tracker Is Nothing Then Return
                                 chosen = CType(tracker.GetType.GetField("TopMenu").GetValue(tracker), Menu).MenuItems.Cast(Of MenuItem).Single(Function(m) m.Text = Item)
                                 tracker.GetType.GetMethod("Deactivate", All).Invoke(tracker, Nothing)
                             End Sub
        Dim watch As New Threading.Thread(Sub()
                                              For i As Integer = 1 To 100
                                                  Threading.Thread.Sleep(100)
                                                  If chosen IsNot Nothing Then Return
                                                  form.Invoke(take)
                                              Next
                                          End Sub) With {.IsBackground = True}
        watch.Start()
        p.Session.Run(Sub()
                          CType(Cell.FieldControl.Controls.Find("btnExtra", True)(0), Button).PerformClick()
                          chosen.PerformClick()
                      End Sub, OnForm)
        Assert.True(p.Session.Errors.Count = 0, String.Join(vbLf, p.Session.Errors))
    End Sub

    <Fact>
    Public Sub AnOpportunityLookupCreatesSelectsAndOpensTheOpportunity()
        Using p As New RecordProjects
            Dim cell As ACTFieldControl = Nothing
            Dim form As SubEntityForm = NewProjectWith(p, MetaDataManager.EntityTypes.Opportunity, "Deal", "Opportunity Name", cell)
            Dim deal As WelvoVia.Designer.Field = p.Field("Deal"), state As Act.UI.ApplicationState = p.Session.App.ApplicationState

            ' A new opportunity, shown in ACT!'s opportunity view and stored.
            Choose(p, cell, "Create a New Opportunity")
            Dim created As Act.Framework.Opportunities.Opportunity = state.CurrentOpportunity
            Assert.Equal(created.ID.ToString, CStr(deal.FieldDescriptor.GetValue(form.SubEntity)))

            ' Another opportunity picked in the lookup, then opened.
            Dim picked As Act.Framework.Opportunities.Opportunity = Nothing
            Choose(p, cell, "Select Opportunity From Lookup", Lookup("Summit licences", Sub(o) picked = CType(o, Act.Framework.Opportunities.Opportunity)))
            Assert.Equal(picked.ID.ToString, CStr(deal.FieldDescriptor.GetValue(form.SubEntity)))
            state.CurrentOpportunity = created
            Choose(p, cell, "Open Opportunity")
            Assert.Equal(picked.ID, state.CurrentOpportunity.ID)
            Assert.Equal(picked.ID.ToString, CStr(deal.FieldDescriptor.GetValue(FieldControlTests.Save(p, form))))
        End Using
    End Sub

    <Fact>
    Public Sub AnActivityLookupCreatesSelectsOpensAndClearsTheActivity()
        Using p As New RecordProjects
            Dim cell As ACTFieldControl = Nothing
            Dim form As SubEntityForm = NewProjectWith(p, MetaDataManager.EntityTypes.Activity, "Visit", "Regarding", cell)
            Dim visit As WelvoVia.Designer.Field = p.Field("Visit"), edited As New List(Of Act.Framework.Activities.Activity)
            Dim edit As Action(Of Form) = Sub(f)
                                              If f.GetType.Name <> "ActivityDialog" Then Return
                                              edited.Add(CType(f.GetType.GetField("Activity", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(f), Act.Framework.Activities.Activity))
                                              CType(f.AcceptButton, Button).PerformClick()
                                          End Sub
            Dim stored = Function() CType(visit.Item(CStr(visit.FieldDescriptor.GetValue(form.SubEntity))), Act.Framework.Activities.Activity)

            ' A double-click on the still empty field opens nothing.
            Dim box As Control = cell.FieldControl.Controls.Find("txtTextBox", True)(0)
            p.Session.Run(Sub() DesignerDialogs.Raise(box, "OnDoubleClick", EventArgs.Empty))
            Assert.Empty(p.Session.Errors)

            ' A new activity with the record's contact, edited in ACT!'s dialog and stored.
            Choose(p, cell, "Create New Activity", edit)
            Assert.Equal(edited(0).ActivityId, stored().ActivityId)
            Assert.Equal(p.Contact("Brown").ID, stored().ActivityContacts.Single.Key)

            ' A demo activity picked in the lookup, opened in the dialog, then cleared.
            Choose(p, cell, "Select Activity From Lookup", Lookup("Product demo", Sub(o) Return))
            Assert.Equal("Product demo", stored().Regarding)
            Choose(p, cell, "Open Activity", edit)
            Assert.Equal(stored().ActivityId, edited(1).ActivityId)
            Choose(p, cell, "Clear Activity")
            Assert.True(stored().IsCleared)
            Assert.Equal("Product demo", CStr(visit.GetValue(FieldControlTests.Save(p, form))))
        End Using
    End Sub

    <Fact>
    Public Sub TheScreenDesignerShowsGridlinesAndItsLinkSavesTheMetadataOnceConfirmed()
        ScreenDesignTests.Designing(Sub(p, form)
                                        CType(form.Controls.Find("chkGridlines", True)(0), CheckBox).Checked = True
                                        Assert.Equal(TableLayoutPanelCellBorderStyle.Inset, ScreenDesignTests.Table(form).CellBorderStyle)
                                        Dim click = Sub() DesignerDialogs.Click(form, "lnkSaveMetadata")
                                        Dim file As String = WelvoVia.Designer.Globals.MetadataFile
                                        IO.File.Delete(file)
                                        p.Session.Run(click, Answer:=DialogResult.No)
                                        Assert.False(IO.File.Exists(file))
                                        p.Session.Run(click, Answer:=DialogResult.Yes)
                                        Assert.Contains("Project Details", IO.File.ReadAllText(file))
                                    End Sub)
    End Sub

End Class
