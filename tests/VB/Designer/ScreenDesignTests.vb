Imports System.Reflection
Imports Infragistics.Win.UltraWinGrid
Imports WelvoVia.Designer

''' <summary>
''' The screen designer on the "Projects" screen (RecordProjects): the record form opened in
''' design mode from QuickView, fields added, moved, spanned, removed and restyled, colour, pictures
''' and text, and a field dropped from QuickView.
''' </summary>
Public Class ScreenDesignTests
    ''' <summary>
    ''' Instance, non-public binding. It reaches the private members the tests drive directly:
    ''' LineAt, ColumnAt, View_CellDoubleClick, _KeyboardMessageHandler and the dialog's owner
    ''' field.
    ''' </summary>
    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic

    ''' <summary>QuickView as its menu item opens it, with its grid's lines drawn.</summary>
    Friend Shared Function QuickView(ByVal p As RecordProjects) As UltraGrid
        ' The menu command runs inside Session.Run, so its errors land in Session.Errors.
        ' Afterwards exactly one QuickView must be open, or Single throws.
        p.Session.Run(Sub() p.Session.App.ExecuteCommand("act-ui://com.act/application/menu/Tools/WelvoViaDesignerQuickView"))
        ' Find searches nested controls too. The first control named grdData is cast to the grid,
        ' so a missing grid fails here with an index error.
        Dim grid As UltraGrid = CType(Application.OpenForms.OfType(Of QuickView).Single.Controls.Find("grdData", True)(0), UltraGrid)
        ' Pending messages are processed so the grid has laid out its lines before callers read
        ' them.
        Application.DoEvents()
        Return grid
    End Function

    ''' <summary>The grid's line (index, first cell's column or -1) showing this object.</summary>
    Friend Shared Function LineOf(ByVal Grid As UltraGrid, ByVal Item As Func(Of Object, Boolean)) As Point
        ' The UltraGrid hosts a DataGridView child. Its RowCount bounds the scan, because LineAt
        ' is asked by display index.
        Dim view As DataGridView = Grid.Controls.OfType(Of DataGridView).Single
        For i As Integer = 0 To view.RowCount - 1
            ' LineAt returns an internal line object, and its Row field links that displayed line
            ' to an UltraGridRow. Lines with no row, or whose list object Item rejects, are
            ' skipped.
            Dim line As Object = GetType(UltraGrid).GetMethod("LineAt", Flags).Invoke(Grid, New Object() {i})
            Dim row As UltraGridRow = CType(line.GetType.GetField("Row").GetValue(line), UltraGridRow)
            If row Is Nothing OrElse Not Item(row.ListObject) Then Continue For
            ' For a matching line, X becomes the first column index that ColumnAt maps to
            ' something. For example, if column 0 maps to nothing and column 1 does, the result is
            ' (1, i).
            For c As Integer = 0 To view.ColumnCount - 1
                If GetType(UltraGrid).GetMethod("ColumnAt", Flags).Invoke(Grid, New Object() {line, c}) IsNot Nothing Then Return New Point(c, i)
            Next
            ' A matching line with no mapped column still returns its row index, with -1 as the
            ' column.
            Return New Point(-1, i)
        Next
        ' Reached only when no displayed line holds an object that Item accepts.
        Throw New Exception("No such line")
    End Function

    ''' <summary>The screen opened in the designer the way QuickView does it: a double-click on its line.</summary>
    Friend Shared Function Design(ByVal p As RecordProjects) As SubEntityForm
        Dim grid As UltraGrid = QuickView(p)
        ' The first line whose list object is a Layout.Screen; the double click below goes to its
        ' cell.
        Dim cell As Point = LineOf(grid, Function(o) TypeOf o Is Layout.Screen)
        ' The grid's private double-click handler is called with that column and row, the same
        ' event QuickView opens a screen on; the sender is passed as Nothing.
        p.Session.Run(Sub() GetType(UltraGrid).GetMethod("View_CellDoubleClick", Flags).Invoke(grid, New Object() {Nothing, New DataGridViewCellEventArgs(cell.X, cell.Y)}))
        ' Any error caught by Session.Run fails the test before the form is looked up.
        Assert.Empty(p.Session.Errors)
        ' Exactly one SubEntityForm must be open, namely the one the double click opened.
        Return Application.OpenForms.OfType(Of SubEntityForm).Single
    End Function

    ''' <summary>Closes the designer's windows (QuickView saves the metadata) while still logged on.</summary>
    Friend Shared Sub CloseAll(ByVal p As RecordProjects)
        p.Session.Run(Sub()
                          ' ToList copies the matching forms first, because closing a form removes
                          ' it from OpenForms while the loop would still be enumerating it.
                          For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) TypeOf x Is SubEntityForm OrElse TypeOf x Is QuickView).ToList
                              f.Close()
                          Next
                      End Sub)
        ' Errors raised while closing, including QuickView's save, fail the test here.
        Assert.Empty(p.Session.Errors)
    End Sub

    ''' <summary>Runs a step on the screen opened in the designer, its windows closed afterwards.</summary>
    Friend Shared Sub Designing(ByVal [Step] As Action(Of RecordProjects, SubEntityForm))
        Using p As New RecordProjects
            ' The Finally closes the designer windows even when the step's asserts fail, so they
            ' do not leak into the next test. Using then disposes the record set-up.
            Try
                ' Design runs before the step, so each step receives a form already in design
                ' mode.
                [Step](p, Design(p))
            Finally
                CloseAll(p)
            End Try
        End Using
    End Sub

    ''' <summary>The form's cell of this label.</summary>
    Friend Shared Function Cell(ByVal Form As SubEntityForm, ByVal Label As String) As ACTFieldControl
        ' The label must match exactly one cell of the form; a missing or duplicated label throws.
        Return RecordTests.Cells(Form).Single(Function(c) c.ControlItem.LabelText = Label)
    End Function

    <Fact>
    Public Sub QuickViewOpensTheScreenInDesignMode()
        Designing(Sub(p, form)
                      ' Design mode is checked three ways: the form's flag, the visible designer
                      ' panel, and a disabled input box, so a click selects the cell instead of
                      ' editing it.
                      Assert.True(form.DesignMode)
                      Assert.True(form.Controls.Find("pnlDesigner", True)(0).Visible)
                      Assert.False(Cell(form, "Budget").InputControl.Enabled)
                  End Sub)
    End Sub

    ''' <summary>The cell (column, row) of the screen's item with this label.</summary>
    Friend Shared Function Place(ByVal Screen As Layout.Screen, ByVal Label As String) As Point
        ' The cast to TableLayoutPosition limits this to items placed in the table layout, and
        ' Single requires a unique label.
        Dim at As Layout.TableLayoutPosition = CType(Screen.Controls.Single(Function(c) c.LabelText = Label).LayoutPosition, Layout.TableLayoutPosition)
        ' The result is Point(column, row), the same order as TableLayoutPanelCellPosition(column,
        ' row) in the asserts.
        Return New Point(at.Column, at.Row)
    End Function

    Friend Shared Function Table(ByVal Form As SubEntityForm) As TableLayoutPanel
        ' The form's table of field cells is the first control named Table.
        Return CType(Form.Controls.Find("Table", True)(0), TableLayoutPanel)
    End Function

    ''' <summary>Clicks a button of the designer panel.</summary>
    Friend Shared Sub Click(ByVal Form As Form, ByVal Button As String)
        ' PerformClick runs the button's click handler without a mouse. Find throws if no control
        ' has this name.
        CType(Form.Controls.Find(Button, True)(0), Button).PerformClick()
    End Sub

    ''' <summary>A click on the field's (disabled) input box, which selects its cell.</summary>
    Friend Shared Sub [Select](ByVal Form As SubEntityForm, ByVal Label As String)
        Dim field As BaseFieldControl = Cell(Form, Label).FieldControl
        ' The point is two pixels inside the input box's top-left corner, in the field control's
        ' coordinates, so it falls on the input.
        Dim inside As Point = field.InputControl.Bounds.Location + New Size(2, 2)
        ' The mouse move comes first, giving the field a pointer position inside its input before
        ' the click that selects the cell.
        DesignerDialogs.Raise(field, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, inside.X, inside.Y, 0))
        DesignerDialogs.Raise(field, "OnClick", EventArgs.Empty)
    End Sub

    <Fact>
    Public Sub AFieldAddedThroughTheDialogIsShownAndKeptAfterANewLogon()
        Designing(Sub(p, form)
                      ' The click runs inside Session.Run, so errors it raises are collected in
                      ' Session.Errors. Exactly one AddFieldToScreenDialog is then expected among
                      ' the open forms.
                      p.Session.Run(Sub() Click(form, "btnAddField"))
                      Dim dialog As AddFieldToScreenDialog = Application.OpenForms.OfType(Of AddFieldToScreenDialog).Single
                      Dim list As ListBox = CType(dialog.Controls.Find("lstFields", True)(0), ListBox)
                      ' The list holds Field objects, so the item is selected by the same instance
                      ' that p.Field returns.
                      list.SelectedItem = p.Field("Create Date")
                      p.Session.Run(Sub() CType(dialog.AcceptButton, Button).PerformClick())
                      Assert.Empty(p.Session.Errors)
                      ' The field is placed at column 1, row 1 both in the screen's layout model
                      ' and in the designer's table.
                      Assert.Equal(New Point(1, 1), Place(p.Screen, "Create Date"))
                      Assert.Equal(New TableLayoutPanelCellPosition(1, 1), Table(form).GetPositionFromControl(Cell(form, "Create Date")))
                      ' Closing saves the metadata, and the new logon reloads it. The later Place
                      ' therefore reads the stored position, not the one held in memory.
                      CloseAll(p)
                      p.LogOnAgain()
                      ' The screen is read afresh from Projects, which must have exactly one.
                      Dim screen As Layout.Screen = p.Projects.Screens.Single
                      Assert.Equal(New Point(1, 1), Place(screen, "Create Date"))
                  End Sub)
    End Sub

    <Fact>
    Public Sub AFieldMovesByButtonAndArrowKeyAndIsRemoved()
        Designing(Sub(p, form)
                      ' Traced from the asserts: Right takes Budget to (1,1) and Up to (1,0), so
                      ' it starts at column 0, row 1.
                      [Select](form, "Budget")
                      Click(form, "btnFieldRight")
                      Assert.Equal(New Point(1, 1), Place(p.Screen, "Budget"))
                      ' The arrow key reaches the application's message filter that design mode added.
                      Dim filter As IMessageFilter = CType(GetType(SubEntityForm).GetField("_KeyboardMessageHandler", Flags).GetValue(form), IMessageFilter)
                      ' &H100 is the Windows key-down message, with the key code as wParam.
                      ' Calling the filter directly delivers the key without going through the
                      ' message loop.
                      filter.PreFilterMessage(Message.Create(form.Handle, &H100, New IntPtr(Keys.Up), IntPtr.Zero))
                      Assert.Equal(New Point(1, 0), Place(p.Screen, "Budget"))
                      ' Remove acts on the field still selected, taking it out of both the screen
                      ' model and the table.
                      Click(form, "btnRemoveField")
                      Assert.False(p.Screen.ContainsField(p.Field("Budget")))
                      Assert.Empty(Table(form).Controls.OfType(Of ACTFieldControl).Where(Function(c) c.ControlItem.LabelText = "Budget"))
                  End Sub)
    End Sub

    ''' <summary>Answers Mono's colour or font dialog with the choice made on it.</summary>
    Friend Shared Function Pick(Of T As CommonDialog)(ByVal Choose As Action(Of T)) As Action(Of Form)
        ' The handler is offered each form shown during Session.Run. Forms whose type name is not
        ' DialogForm are ignored, so a single handler can wait through other forms.
        Return Sub(f)
                   If f.GetType.Name <> "DialogForm" Then Return
                   ' The dialog form's private owner field holds the CommonDialog component.
                   ' Choose sets its value before OK, so the dialog returns that choice.
                   Choose(CType(f.GetType.GetField("owner", Flags).GetValue(f), T))
                   f.Controls.OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
               End Sub
    End Function

    <Fact>
    Public Sub FieldPropertiesChangeTheLabelWidthSpanAndColourOfTheSelectedField()
        Designing(Sub(p, form)
                      [Select](form, "Budget")
                      Click(form, "btnFieldProperties")
                      Dim props As FieldProperties = Application.OpenForms.OfType(Of FieldProperties).Single
                      ' The values are typed into the properties form's own controls; the asserts
                      ' then check that they reach both the model and the designer.
                      props.Controls.Find("txtLabelText", True)(0).Text = "Cost"
                      CType(props.Controls.Find("txtFieldWidth", True)(0), NumericUpDown).Value = 300
                      CType(props.Controls.Find("txtColumnSpan", True)(0), NumericUpDown).Value = 2
                      ' The text colour picker is a picture box that opens on its click. The
                      ' colour dialog it shows is answered with red through Pick.
                      p.Session.Run(Sub() DesignerDialogs.Raise(props.Controls.Find("picTextColor", True)(0), "OnClick", EventArgs.Empty), Pick(Of ColorDialog)(Sub(d) d.Color = Color.Red))
                      p.Session.Run(Sub() Click(props, "btnLabelFont"), Pick(Of FontDialog)(Sub(d) d.Font = New Font(d.Font.FontFamily, 14)))
                      Dim budget As Layout.ControlItem = p.Screen.Controls.Single(Function(c) c.Field Is p.Field("Budget"))
                      ' Model check, joined into one string: label, width, span and label colour
                      ' are compared at once, e.g. "Cost|300|2|" followed by red's ARGB value.
                      Assert.Equal("Cost|300|2|" & Color.Red.ToArgb, budget.LabelText & "|" & budget.FieldControlWidth & "|" & CType(budget.LayoutPosition, Layout.TableLayoutPosition).ColumnSpan & "|" & budget.LabelTextColor.ToArgb)
                      ' Designer check: the shown label's text, the font size 14 chosen in the
                      ' font dialog, and the table's column span of the field's control.
                      Assert.Equal("Cost|14|2", budget.FieldControl.FieldControl.Label.Text & "|" & budget.FieldControl.FieldControl.Label.Font.Size & "|" & Table(form).GetColumnSpan(budget.FieldControl))
                  End Sub)
    End Sub

    <Fact>
    Public Sub TheBackgroundColourAPictureAndATextGoOnTheScreen()
        Designing(Sub(p, form)
                      ' The background picker opens the colour dialog, answered light blue; the
                      ' colour ends up in the screen's TableBackColor.
                      p.Session.Run(Sub() DesignerDialogs.Raise(form.Controls.Find("picBackgroundColor", True)(0), "OnClick", EventArgs.Empty), Pick(Of ColorDialog)(Sub(d) d.Color = Color.LightBlue))
                      Assert.Equal(Color.LightBlue.ToArgb, p.Screen.TableBackColor.ToArgb)
                      ' A 20×10 PNG is written into the session's folder for the picture dialog to
                      ' pick; its size is checked once loaded.
                      Dim file As String = IO.Path.Combine(p.Session.Folder, "logo.png")
                      Using b As New Bitmap(20, 10)
                          b.Save(file, Imaging.ImageFormat.Png)
                      End Using
                      p.Session.Run(Sub() Click(form, "btnAddImage"), Sub(f)
                                                                          If f.GetType.Name <> "DialogForm" Then Return
                                                                          ' Among the open dialog's plain ComboBoxes (exact
                                                                          ' type, so subclasses are excluded), the second one
                                                                          ' is given the file path, and Open then accepts it.
                                                                          f.Controls.OfType(Of ComboBox).Where(Function(c) c.GetType Is GetType(ComboBox)).ElementAt(1).Text = file
                                                                          f.Controls.OfType(Of Button).First(Function(b) b.Text = "Open").PerformClick()
                                                                      End Sub)
                      p.Session.Run(Sub() Click(form, "btnAddText"), Sub(f)
                                                                         ' The text prompt is a plain Form of the exact type,
                                                                         ' with one TextBox and one OK button.
                                                                         If f.GetType IsNot GetType(Form) Then Return
                                                                         f.Controls.OfType(Of TextBox).Single.Text = "Site notes"
                                                                         f.Controls.OfType(Of Button).Single(Function(b) b.Text = "OK").PerformClick()
                                                                     End Sub)
                      ' Joining the errors into one string shows their text if the assert fails.
                      Assert.Equal("", String.Join(vbLf, p.Session.Errors))
                      ' The picture takes the first free cell (row 0, column 1), the text the next one.
                      Dim picture As Layout.ControlItem = p.Screen.Controls.Single(Function(c) c.IsPicture)
                      Dim text As Layout.ControlItem = p.Screen.Controls.Single(Function(c) c.IsLabel)
                      Assert.Equal(New Size(20, 10), picture.Picture.Size)
                      ' The picture item has an empty label, so Place finds it by "".
                      Assert.Equal({New Point(1, 0), New Point(2, 0)}, {Place(p.Screen, ""), Place(p.Screen, "Site notes")})
                      Assert.Equal("Site notes", text.FieldControl.FieldControl.Label.Text)
                      Assert.IsType(Of StaticPictureFieldControl)(picture.FieldControl.FieldControl)
                      CloseAll(p)
                      p.LogOnAgain()
                      Dim screen As Layout.Screen = p.Projects.Screens.Single
                      ' Colour, picture size and text are all read from the reloaded screen and
                      ' compared as one string.
                      Assert.Equal(Color.LightBlue.ToArgb & " 20x10 Site notes", screen.TableBackColor.ToArgb & " " & screen.Controls.Single(Function(c) c.IsPicture).Picture.Width & "x" & screen.Controls.Single(Function(c) c.IsPicture).Picture.Height & " " & screen.Controls.Single(Function(c) c.IsLabel).LabelText)
                  End Sub)
    End Sub

    <Fact>
    Public Sub AFieldDraggedFromQuickViewIsDroppedOnTheCellUnderThePointer()
        Designing(Sub(p, form)
                      ' QuickView is still open after Design opened the screen from it.
                      Dim grid As UltraGrid = CType(Application.OpenForms.OfType(Of QuickView).Single.Controls.Find("grdData", True)(0), UltraGrid)
                      Dim line As Point = LineOf(grid, Function(o) o Is p.Field("Create Date"))
                      ' Its line selected alone (the double click that opened the screen selected the screen's line).
                      grid.Controls.OfType(Of DataGridView).Single.ClearSelection()
                      grid.Controls.OfType(Of DataGridView).Single.Rows(line.Y).Selected = True
                      ' QuickView drags its selected rows (DoDragDrop, which waits for a real mouse on Mono): the same data dropped on row 1 of the last column.
                      Dim cells As TableLayoutPanel = Table(form)
                      ' The target sits 20 pixels left of the table's right edge and 5 pixels
                      ' below the first row's height, so it is in row 1 of the last column. It is
                      ' given in screen coordinates, as drag events carry them.
                      Dim target As Point = cells.PointToScreen(New Point(cells.Width - 20, cells.GetRowHeights(0) + 5))
                      ' The drag data is the grid's selected rows, as QuickView drags them, with
                      ' Copy allowed.
                      Dim drag As New DragEventArgs(New DataObject(grid.Selected.Rows), 0, target.X, target.Y, DragDropEffects.Copy, DragDropEffects.None)
                      ' DragOver is raised before DragDrop, in the order a real drag produces
                      ' them.
                      DesignerDialogs.Raise(cells, "OnDragOver", drag)
                      DesignerDialogs.Raise(cells, "OnDragDrop", drag)
                      ' Column 5 is where the target point falls; the model and the table must
                      ' both put the field at (5,1).
                      Assert.Equal(New Point(5, 1), Place(p.Screen, "Create Date"))
                      Assert.Equal(New TableLayoutPanelCellPosition(5, 1), cells.GetPositionFromControl(Cell(form, "Create Date")))
                  End Sub)
    End Sub

End Class
