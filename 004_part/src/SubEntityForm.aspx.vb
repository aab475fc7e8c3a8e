' Builds a popup form that edits one record of a custom table, laying out field controls and
' child-record grids from a stored screen layout. Page_Load reads the table, screen and record IDs
' from the query string. It then applies any contact, company, group or custom-record choice
' waiting in session, clears cached field data, and builds the grid and footer buttons.
' CreateTable fills ControlsLookup with one control per layout item, and UpdateRecord reads those
' same controls back with the same choice of control per field type, so the two must change
' together. OK saves and closes the window; the search buttons save first and then open a picker
' dialog; closing the popup reloads the page that opened it.
Imports WelvoVia.Designer
Imports System.Drawing
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class Designer_SubEntityForm
Inherits Act.Web.Framework.Page
    ''' <summary>
    ''' Table, screen and record are loaded fresh in Page_Load on every request, including
    ''' postbacks, before any click handler runs.
    ''' </summary>
    Dim _Table As CustomTable
    Dim _Screen As Layout.Screen
    Dim _Record As Act.Framework.CustomEntities.CustomSubEntity
    ''' <summary>
    ''' Maps each layout ControlItem to the control built for it. It is rebuilt by CreateTable on
    ''' every load, so the click handlers, which run after Load, find the controls that UpdateRecord
    ''' reads back.
    ''' </summary>
    Dim _ControlsLookup As New Hashtable
    Private ScreenScript As IScript
    ''' <summary>
    ''' Converted by position with Enum.ToObject to the grid control's own enum, so the order
    ''' matters: CSEChildRecords has value 3 and is passed as 3.
    ''' </summary>
    Public Enum ShowTypes
        ContactChildRecords
        CompanyChildRecords
        GroupChildRecords
        CSEChildRecords
        CustomTable
        Contacts
        Companies
        Groups
    End Enum
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return Context.Profile
        End Get
    End Property
    Protected ReadOnly Property ApplicationInstance() As System.Web.HttpApplication
        Get
            Return Context.ApplicationInstance
        End Get
    End Property
    Public ReadOnly Property Table() As CustomTable
        Get
            Return _Table
        End Get
    End Property
    Public ReadOnly Property Screen() As Layout.Screen
        Get
            Return _Screen
        End Get
    End Property
    Public ReadOnly Property Record() As Act.Framework.CustomEntities.CustomSubEntity
        Get
            Return _Record
        End Get
    End Property
    Public ReadOnly Property ControlsLookup() As Hashtable
        Get
            Return _ControlsLookup
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The opener's href is assigned to itself on unload, so the opening page reloads and shows
        ' whatever this popup saved.
        body.Attributes.Item("onunload") = "window.opener.location.href = window.opener.location.href;"
        Dim tableId As String = Request.QueryString("Table")
        Dim screenId As String = Request.QueryString("Screen")
        Dim sceRecId As String = Request.QueryString("Record")
        Dim cont As String
        _Table = Globals.CTM.CustomTable(tableId)
        _Screen = Globals.LayoutManager.Screens.Item(screenId)
        ' The record ID must be a valid GUID string; New Guid throws on a missing or malformed
        ' value. Only the first returned entity is used.
        _Record = Table.Manager.GetCustomEntitiesByID(Nothing, New Guid() {New Guid(sceRecId)})(0)

        ' CStr of a missing session value gives an empty string, so this block runs only when an
        ' ID was stored. The key is cleared before use, so a later reload does not apply the same
        ' choice again. The record's contacts are set to a one-item list holding that contact and
        ' saved at once.
        cont = CStr(Session("ContactReturn"))
        If cont <> "" Then

            Session("ContactReturn") = ""
            Dim contacts As Act.Framework.Contacts.Contact = Globals.ACTApp.Contacts.GetContactsByID(Nothing, New Guid() {New Guid(cont)})(0)

            Me.Record.SetContacts(Globals.ACTApp.Contacts.GetContactAsContactList(contacts))
            Me.Record.Update()
        End If

        ' Works the same way as the contact block, for a company ID.
        cont = CStr(Session("CompanyReturn"))
        If cont <> "" Then

            Session("CompanyReturn") = ""
            Dim companies As Act.Framework.Companies.Company = Globals.ACTApp.Companies.GetCompaniesByID(Nothing, New Guid() {New Guid(cont)})(0)

            Me.Record.SetCompanies(Globals.ACTApp.Companies.GetCompanyAsCompanyList(companies))
            Me.Record.Update()
        End If

        ' Works the same way as the contact block, for a group ID.
        cont = CStr(Session("GroupReturn"))
        If cont <> "" Then

            Session("GroupReturn") = ""
            Dim groups As Act.Framework.Groups.Group = Globals.ACTApp.Groups.GetGroupsByID(Nothing, New Guid() {New Guid(cont)})(0)

            Me.Record.SetGroups(Globals.ACTApp.Groups.GetGroupAsGroupList(groups))
            Me.Record.Update()
        End If

        ' CSEReturn holds the chosen value and ReturnField names the field to receive it. The
        ' value is written only if some relationship's ChildTableFieldName equals that field name.
        ' Update is called once per matching relationship and again after the loop, even when
        ' nothing matched.
        cont = CStr(Session("CSEReturn"))
        If cont <> "" Then
            Session("CSEReturn") = ""
            Dim fldName As String = CStr(Session("ReturnField"))
            Session("ReturnField") = ""
            For Each rel As Relationship In Me.Table.Relationships
                If rel.ChildTableFieldName = fldName Then
                    Table.GetField(fldName).SetValue(Record, cont)
                    Me.Record.Update()
                End If
            Next
            Me.Record.Update()
        End If
        ' Link values are cached per record on the fields: cleared so the form shows a link just
        ' picked or set, as the desktop lookup field control does before it shows its value.
        For Each f As Field In Table.FieldDescriptors
            f.ClearCachedData()
        Next
        ' The window title and header both come from the screen's name.
        Title = Screen.Name
        HeaderText.Text = Screen.Name
        CreateTable()
        CreateFooter()
    End Sub

    ''' <summary>
    ''' Walks the layout grid row by row and column by column. Each layout position becomes two HTML
    ''' cells, a label cell and a control cell, so spans are doubled when written out. Layout items
    ''' that span rows or columns record the positions they cover in the rows and cols lists, so
    ''' later empty positions emit only the cells that are still needed.
    ''' </summary>
    Sub CreateTable()
        ' Keys are "row,col" strings. rows holds positions covered by a row span, and cols holds
        ' positions covered by a column span; each list includes the spanning item's own position.
        Dim rows As New ArrayList
        Dim cols As New ArrayList

        Dim tbl As New Table
        phTable.Controls.Add(tbl)

        ' The page background is set to the screen's table colour so the area around the table
        ' matches it.
        body.Style.Add("background-color", System.Drawing.ColorTranslator.ToHtml(Screen.TableBackColor))


        For x As Integer = 0 To Screen.NumRows - 1
            Dim tr As New TableRow
            tbl.Rows.Add(tr)
            tbl.BackColor = Screen.TableBackColor

            For y As Integer = 0 To Screen.NumCols - 1
                ' Returns Nothing when no item with a field or relationship sits at this position,
                ' which sends the loop to the empty-cell branch below.
                Dim ctlItem As Layout.ControlItem = GetControlItem(x, y)
                ' Any exception while building a position is shown as a message, and that position
                ' simply produces no cells.
                Try
                    If ctlItem IsNot Nothing AndAlso ctlItem.Field IsNot Nothing Then
                        Dim fldValue As String = ""
                        ' When there is no record, the controls are built with empty values.
                        If Record IsNot Nothing Then
                            fldValue = ctlItem.Field.GetValue(Record)
                        Else
                            fldValue = ""
                        End If
                        Dim lbl As New Label
                        lbl.Text = ctlItem.LabelText
                        lbl.ForeColor = ctlItem.LabelTextColor
                        lbl.Font.Size = 1
                        lbl.Style.Item("Font-Size") = "8pt"
                        Dim tc As New TableCell
                        tc.Controls.Add(lbl)
                        tc.Style.Item("padding-top") = 5
                        tr.Controls.Add(tc)
                        Dim extrabutton As ImageButton = Nothing
                        Dim ctrl As Control
                        ' The control type follows the field type: Bit gets a check box, the three
                        ' date types get a date drop-down, and everything else gets a picklist
                        ' when the field has a drop-down, otherwise a text box. UpdateRecord casts
                        ' the stored control using the same tests.
                        Select Case ctlItem.Field.ACTFieldType
                            Case Act.Framework.Database.FieldDataType.Bit
                                ctrl = New CheckBox
                                ' Checked is passed ByRef, so VB copies the parsed result back
                                ' into the property. "True" checks the box; "", "1" or any
                                ' unparsable text leaves it unchecked, because TryParse yields
                                ' False on failure.
                                Boolean.TryParse(fldValue, CType(ctrl, CheckBox).Checked)
                                CType(ctrl, CheckBox).Enabled = Not IsReadonly(ctlItem)
                            Case Act.Framework.Database.FieldDataType.ShortDate, Act.Framework.Database.FieldDataType.ShortDateTime, Act.Framework.Database.FieldDataType.LongDateTime

                                Dim dd As New Act.Web.Controls.DateDropDown()
                                ' Binary carries the field name as UTF-8 bytes in Base64; for
                                ' example, a field named "Due" gives "RHVl".
                                dd.Binary = System.Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(ctlItem.Field.Name))
                                dd.CurrentEntity = Record
                                dd.Width = ctlItem.FieldControlWidth
                                dd.Height = ctlItem.FieldControlHeight
                                dd.DDType = Act.Web.Controls.DropDownType.Normal
                                ' The ID is the field name with a fixed prefix, unlike the
                                ' picklist below, which uses the bare field name.
                                dd.ID = "12345" & ctlItem.Field.Name
                                ' UpdateRecord reads this text box back. An empty value there
                                ' leaves the stored date untouched.
                                dd.visibleTextbox.Text = fldValue
                                dd.Type = "Date"
                                ctrl = dd
                            Case Else
                                If ctlItem.Field.HasDropdown Then
                                    Dim picklist As New Act.Web.Controls.Picklist
                                    picklist.CurrentEntity = Record
                                    picklist.Width = ctlItem.FieldControlWidth
                                    picklist.Height = Unit.Pixel(ctlItem.FieldControlHeight)
                                    picklist.BackColor = ctlItem.FieldBackColor
                                    picklist.DDType = Act.Web.Controls.DropDownType.Picklist
                                    picklist.Multiple = ctlItem.Field.DropdownAttribute.IsMultiSelect
                                    ' The picklist's ID comes from the field's drop-down attribute
                                    ' and is resolved to the list object here.
                                    Dim plid As Guid = ctlItem.Field.DropdownAttribute.PickListID
                                    Dim pl As Act.Framework.PickLists.PickList = Globals.ACTApp.PickLists.GetPickList(plid)
                                    Try
                                        ' Two non-public fields, fieldDescriptor and pickList, on
                                        ' the DropDownControl base type are filled by reflection,
                                        ' by name. If either assignment fails, the error is shown,
                                        ' but the picklist is still built and added.
                                        GetType(Act.Web.Controls.DropDown.DropDownControl).GetField("fieldDescriptor", System.Reflection.BindingFlags.SetField Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic).SetValue(picklist, CType(ctlItem.Field.FieldDescriptor, DRARAVAN.ACTFieldDescriptor).FieldDescriptor)
                                        GetType(Act.Web.Controls.DropDown.DropDownControl).GetField("pickList", System.Reflection.BindingFlags.SetField Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic).SetValue(picklist, pl)
                                    Catch ex As Exception
                                        ShowMessage(ex.ToString(), Color.Red, Color.White)
                                    End Try
                                    picklist.Binary = System.Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(ctlItem.Field.Name))
                                    picklist.ID = ctlItem.Field.Name
                                    picklist.visibleTextbox.Text = fldValue
                                    ctrl = picklist
                                Else
                                    ' These field kinds get a text box plus a search button.
                                    ' IsReadonly returns True for every one of these kinds, so the
                                    ' box cannot be typed in and the value changes only through
                                    ' the picker.
                                    If ctlItem.Field.IsLookupField OrElse ctlItem.Field.IsContactField OrElse ctlItem.Field.IsCompanyField OrElse ctlItem.Field.IsGroupField Then
                                        ctrl = New TextBox
                                        With CType(ctrl, TextBox)
                                            .Text = fldValue
                                            .Width = ctlItem.FieldControlWidth
                                            .Height = Unit.Pixel(ctlItem.FieldControlHeight)
                                            ' IIf returns Object, which is converted to
                                            ' TextBoxMode here; only LongText fields get a
                                            ' multi-line box.
                                            .TextMode = IIf(ctlItem.Field.ACTFieldType = Act.Framework.Database.FieldDataType.LongText, TextBoxMode.MultiLine, TextBoxMode.SingleLine)
                                            .ReadOnly = IsReadonly(ctlItem)
                                            .BackColor = ctlItem.FieldBackColor
                                        End With

                                        extrabutton = New ImageButton
                                        extrabutton.Width = Unit.Pixel(16)
                                        extrabutton.Height = Unit.Pixel(16)
                                        ' The button's ID is the field's DisplayName.
                                        ' ExtraButton_Click decides which picker to open from this
                                        ' ID, so the ID drives the dispatch.
                                        extrabutton.ID = ctlItem.Field.DisplayName
                                        extrabutton.ImageUrl = "../designer/img/search.png"
                                        ' The handler is attached on every load because the button
                                        ' is rebuilt each time; without it, the postback click
                                        ' would not reach ExtraButton_Click.
                                        AddHandler extrabutton.Click, AddressOf ExtraButton_Click
                                    Else
                                        ctrl = New TextBox
                                        With CType(ctrl, TextBox)
                                            .Text = fldValue

                                            .Width = ctlItem.FieldControlWidth
                                            .Height = Unit.Pixel(ctlItem.FieldControlHeight)
                                            .TextMode = IIf(ctlItem.Field.ACTFieldType = Act.Framework.Database.FieldDataType.LongText, TextBoxMode.MultiLine, TextBoxMode.SingleLine)
                                            .ReadOnly = IsReadonly(ctlItem)
                                            .BackColor = ctlItem.FieldBackColor
                                        End With

                                    End If

                                End If
                        End Select
                        Dim cell As New TableCell
                        ControlsLookup.Add(ctlItem, ctrl)
                        ' Each layout column is a label cell plus a control cell, so the control
                        ' cell spans the remaining cells. For example, ColumnSpan 2 gives 2*2-1 =
                        ' 3: the label cell plus 3 control cells fill 4 HTML cells, which is two
                        ' layout columns.
                        cell.ColumnSpan = CType(ctlItem.LayoutPosition, Layout.TableLayoutPosition).ColumnSpan * 2 - 1
                        cell.RowSpan = CType(ctlItem.LayoutPosition, Layout.TableLayoutPosition).RowSpan
                        ' For example, an item at (0,1) with ColumnSpan 2 adds "0,1" and "0,2", so
                        ' the empty position (0,2) later emits no cells.
                        If cell.ColumnSpan > 1 Then
                            For c As Integer = y To y + CType(ctlItem.LayoutPosition, Layout.TableLayoutPosition).ColumnSpan - 1
                                cols.Add(CStr(x) & "," & CStr(c))
                            Next
                        End If
                        ' For example, an item at (0,1) with RowSpan 2 adds "0,1" and "1,1", so
                        ' position (1,1) later emits one cell for its label slot, while the
                        ' control column stays covered by the span.
                        If cell.RowSpan > 1 Then
                            For r As Integer = x To x + CType(ctlItem.LayoutPosition, Layout.TableLayoutPosition).RowSpan - 1
                                rows.Add(CStr(r) & "," & CStr(y))
                            Next
                        End If
                        cell.Controls.Add(ctrl)
                        If extrabutton IsNot Nothing Then
                            cell.Controls.Add(extrabutton)
                        End If
                        tr.Controls.Add(cell)
                        tr.VerticalAlign = VerticalAlign.Top
                    ElseIf ctlItem IsNot Nothing AndAlso ctlItem.Relationship IsNot Nothing Then
                        Try
                            Dim lbl As New Label
                            lbl.Text = ctlItem.LabelText
                            lbl.ForeColor = ctlItem.LabelTextColor
                            lbl.Font.Size = 1
                            lbl.Style.Item("Font-Size") = "8pt"
                            Dim tc As New TableCell
                            tc.Controls.Add(lbl)
                            tr.Controls.Add(tc)
                            Dim ctrl As Control = Page.LoadControl("../designer/grid.ascx")
                            ctrl.GetType.GetProperty("Rel", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.SetProperty).SetValue(ctrl, ctlItem.Relationship, New Object() {})
                            Dim st As System.Reflection.PropertyInfo = ctrl.GetType.GetProperty("SetShowType", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.SetProperty)
                            st.SetValue(ctrl, [Enum].ToObject(st.PropertyType, ShowTypes.CSEChildRecords), New Object() {})
                            ' Record.ID is read here, so a missing record makes this throw into
                            ' the grid error message.
                            ctrl.GetType.GetField("ParentID", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.SetField).SetValue(ctrl, Me.Record.ID.ToString)
                            ctrl.GetType.GetField("Width", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.SetField).SetValue(ctrl, ctlItem.FieldControlWidth)
                            ctrl.GetType.GetField("Height", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.SetField).SetValue(ctrl, ctlItem.FieldControlHeight)
                            Dim cell As New TableCell
                            ' The grid is stored in ControlsLookup, but UpdateRecord skips items
                            ' without a Field, so grids are never read back.
                            ControlsLookup.Add(ctlItem, ctrl)
                            cell.ColumnSpan = CType(ctlItem.LayoutPosition, Layout.TableLayoutPosition).ColumnSpan * 2 - 1
                            cell.RowSpan = CType(ctlItem.LayoutPosition, Layout.TableLayoutPosition).RowSpan
                            If cell.ColumnSpan > 1 Then
                                For c As Integer = y To y + CType(ctlItem.LayoutPosition, Layout.TableLayoutPosition).ColumnSpan - 1
                                    cols.Add(CStr(x) & "," & CStr(c))
                                Next
                            End If

                            If cell.RowSpan > 1 Then
                                For r As Integer = x To x + CType(ctlItem.LayoutPosition, Layout.TableLayoutPosition).RowSpan - 1
                                    rows.Add(CStr(r) & "," & CStr(y))
                                Next
                            End If
                            cell.Controls.Add(ctrl)
                            tr.Controls.Add(cell)
                            tr.VerticalAlign = VerticalAlign.Top
                        Catch ex As Exception
                            ShowMessage("Error creating grid: " & ex.ToString, Color.Red, Color.White)
                        End Try
                    Else
                        ' A position covered by a row span above still needs one cell for its
                        ' label column; its control column is already taken by the span.
                        If rows.Contains(CStr(x) & "," & CStr(y)) Then
                            Dim cell As New TableCell
                            tr.Controls.Add(cell)
                        ElseIf cols.Contains(CStr(x) & "," & CStr(y)) Then
                            Continue For
                        Else
                            ' An uncovered empty position emits two empty cells so the following
                            ' columns stay aligned.
                            Dim cell As New TableCell
                            tr.Controls.Add(cell)
                            Dim cellLbl As New TableCell
                            tr.Controls.Add(cellLbl)
                        End If
                    End If
                Catch ex As Exception
                    ShowMessage("Error creating field: " & ex.ToString, Color.Red, Color.White)
                End Try

            Next
        Next
    End Sub


    ''' <summary>
    ''' The buttons and their handlers are recreated on every load, so postback clicks find them.
    ''' </summary>
    Private Sub CreateFooter()
        Dim btnOK As New Button
        Dim btnCancel As New Button
        btnOK.Text = "OK"
        btnCancel.Text = "Cancel"
        btnOK.Height = 23
        btnOK.Width = 75
        btnCancel.Height = 23
        btnCancel.Width = 75
        AddHandler btnOK.Click, AddressOf btnOK_Click
        AddHandler btnCancel.Click, AddressOf btnCancel_Click
        phFooter.Controls.Add(btnOK)
        phFooter.Controls.Add(btnCancel)
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The window closes only when UpdateRecord returns True. If a required field is empty, the
        ' page stays open with the message shown.
        If UpdateRecord() = True Then

            ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), "close", "<script> window.close();  </script>", False)

        End If
    End Sub


    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Closes without saving form edits. Any session-returned links were already saved during
        ' Page_Load.
        ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), "close", "<script> window.close();  </script>", False)
    End Sub

    ''' <summary>
    ''' Saves the form first so typed values survive. It then opens a modal picker and, after the
    ''' picker closes, reloads this window, which runs Page_Load and its session checks again.
    ''' </summary>
    Private Sub ExtraButton_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)

        If UpdateRecord() = True Then
            Dim imgBtn As ImageButton = CType(sender, ImageButton)
            ' The test is a substring match on the DisplayName-based ID, checked in the order
            ' Contact, Company, Group. A custom field whose display name contains one of these
            ' words opens that picker.
            If imgBtn.ID.Contains("Contact") Then
                ScriptManager.RegisterClientScriptBlock(sender, sender.GetType, "hello", "<SCRIPT>" & "window.showModalDialog('../designer/default.aspx?ShowType=Contacts'); window.location.href=window.location.href; </SCRIPT>", False)

            ElseIf imgBtn.ID.Contains("Company") Then
                ScriptManager.RegisterClientScriptBlock(sender, sender.GetType, "hello", "<SCRIPT>" & "window.showModalDialog('../designer/default.aspx?ShowType=Companies'); window.location.href=window.location.href;</SCRIPT>", False)
            ElseIf imgBtn.ID.Contains("Group") Then
                ScriptManager.RegisterClientScriptBlock(sender, sender.GetType, "hello", "<SCRIPT>" & "window.showModalDialog('../designer/default.aspx?ShowType=Groups'); window.location.href=window.location.href;</SCRIPT>", False)
            Else

                ' Any other button ID is matched against relationship child field names. If
                ' nothing matches, no dialog opens.
                Dim fld As String = imgBtn.ID
                Dim rel As Relationship = Nothing
                For Each r As Relationship In Me.Table.Relationships
                    If r.ChildTableFieldName = fld Then
                        rel = r
                        Exit For
                    End If
                Next
                If rel IsNot Nothing Then
                    ' The parent table name and the child field name go in the query string.
                    ' ReturnField is the same name that Page_Load later compares with
                    ' ChildTableFieldName.
                    ScriptManager.RegisterClientScriptBlock(sender, sender.GetType, "hello", "<SCRIPT>" & "window.showModalDialog('../designer/default.aspx?ShowType=CustomTable" & "&Table=" & rel.ParentTableName & "&ReturnAction=Return&ReturnField=" & rel.ChildTableFieldName & "'); window.location.href=window.location.href;</SCRIPT>", False)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Walks Screen.Controls in layout order and handles only items that have a field and a built
    ''' control. It writes values that differ from the record's current values, saves once at the
    ''' end, and returns False only when a required field is empty.
    ''' </summary>
    Private Function UpdateRecord() As Boolean
        UpdateRecord = False
        Dim changed As Boolean = False
        Dim needsdata As Boolean = False
        For Each ctlItem As Layout.ControlItem In Screen.Controls
            If ctlItem IsNot Nothing AndAlso ctlItem.Field IsNot Nothing AndAlso ControlsLookup.Contains(ctlItem) Then
                Dim fldData As String
                Dim isNullorEmpty As Boolean = False
                Dim ctrl As Control = ControlsLookup(ctlItem)
                Select Case ctlItem.Field.ACTFieldType
                    Case Act.Framework.Database.FieldDataType.Bit
                        ' A Boolean assigned to a String becomes "True" or "False", which matches
                        ' the text CreateTable parses.
                        fldData = CType(ctrl, CheckBox).Checked
                    Case Act.Framework.Database.FieldDataType.ShortDate, Act.Framework.Database.FieldDataType.ShortDateTime, Act.Framework.Database.FieldDataType.LongDateTime
                        fldData = CType(ctrl, Act.Web.Controls.DateDropDown).visibleTextbox.Text
                        ' An empty date is flagged so it never overwrites a stored date, though
                        ' the required-field check below still applies to it.
                        If fldData = "" Then
                            isNullorEmpty = True
                        End If
                    Case Else
                        If ctlItem.Field.HasDropdown Then
                            fldData = CType(ctrl, Act.Web.Controls.Picklist).visibleTextbox.Text
                        Else
                            fldData = CType(ctrl, TextBox).Text
                        End If
                End Select

                ' The first empty required field stops the loop with a message. Fields assigned
                ' earlier in the loop stay set on the in-memory record, but Update is not called.
                If ctlItem.Field.Field IsNot Nothing AndAlso Not ctlItem.Field.Field.AllowEmpty AndAlso fldData = "" Then
                    ShowMessage("A required field is not filled in: " & ctlItem.Field.DisplayName, Color.Black, Color.White)
                    needsdata = True
                    Exit For
                Else
                    ' A value is written only when its text differs from the record's current
                    ' value; for example, an unchanged check box reads "True" against "True" and
                    ' is skipped.
                    If isNullorEmpty = False AndAlso Not (fldData = ctlItem.Field.GetValue(Record)) Then

                        ctlItem.Field.SetValue(Record, fldData)
                        changed = True
                    End If
                End If
            End If
        Next
        ' A single Update saves all changed fields together, and no save happens when nothing
        ' changed.
        If changed AndAlso needsdata = False Then
            Me.Record.Update()
        End If
        If needsdata Then
            UpdateRecord = False
        Else
            ' True is also returned when nothing changed, so OK still closes the window.
            UpdateRecord = True
        End If
    End Function

    ''' <summary>
    ''' Sets inline colours and text on the message element. Each call replaces the previous text,
    ''' so only the last message of a request is shown.
    ''' </summary>
    Private Sub ShowMessage(ByVal Message As String, ByVal BackColor As System.Drawing.Color, ByVal ForeColor As System.Drawing.Color)
        lblMessage.Style.Add("Background-Color", System.Drawing.ColorTranslator.ToHtml(BackColor))
        lblMessage.Style.Add("Color", System.Drawing.ColorTranslator.ToHtml(ForeColor))
        lblMessage.InnerText = Message
        lblMessage.Visible = True
    End Sub

    ''' <summary>
    ''' Returns the first item whose table position matches the given row and column and that has a
    ''' field or a relationship. Items with neither are passed over, so that position counts as
    ''' empty. The scan runs once per grid position.
    ''' </summary>
    Private Function GetControlItem(ByVal row As Integer, ByVal col As Integer) As Layout.ControlItem
        For Each ci As Layout.ControlItem In Screen.Controls
            If CType(ci.LayoutPosition, Layout.TableLayoutPosition).Row = row AndAlso _
            CType(ci.LayoutPosition, Layout.TableLayoutPosition).Column = col Then
                If ci.Field IsNot Nothing OrElse ci.Relationship IsNot Nothing Then
                    Return ci
                End If
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns True for fields marked read-only, for contact, company, group and lookup fields, and
    ''' for fields without a descriptor. These disable the check box or make the text box read-only
    ''' in CreateTable.
    ''' </summary>
    Private Function IsReadonly(ByVal ci As Layout.ControlItem) As Boolean
        If ci.Field.IsReadOnly OrElse ci.Field.IsContactField OrElse ci.Field.IsCompanyField OrElse ci.Field.IsGroupField OrElse ci.Field.FieldDescriptor Is Nothing OrElse ci.Field.IsLookupField Then
            Return True
        End If
        Return False
    End Function
End Class
