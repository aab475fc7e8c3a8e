' Shows a data component's items in an Infragistics UltraGrid and keeps the grid's layout in the
' Columns, Groups, sort and FilterXML state of this display style. RefreshDisplay either loads a
' new collection through LoadDataIntoCollection or rebuilds the field descriptors for the same
' collection. Both paths then call SetGridColumns, which applies styles, widths, summaries, sort
' and group-by, and then SetGridFilters, which restores filters from FilterXML. Grid events write
' user changes back into that state: sort and focus loss rebuild Groups, column resizes update
' widths, and filter edits rewrite FilterXML. InnerSerialize and InnerDeserialize persist the
' state as XML. Print draws the filtered rows page by page and keeps its place in ListPos between
' calls.
Imports LVI = System.Windows.Forms.ListViewItem
Imports System.Collections
Imports System.IO
Imports Ascend.Windows.Forms
Imports System.Xml
Imports System.Windows.Forms.Form
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win

''' <summary>
''' Derives from BaseDisplayStyle and overrides its style identifiers, properties editor, component,
''' serialization, refresh, printing and close behaviour.
''' </summary>
Public Class UltraList
    Inherits WelvoVia.BaseDisplayStyle
    ''' <summary>
    ''' Group-by columns as ListColumn entries. The LostFocus handler rebuilds this from the grid,
    ''' deserialization appends to it, and SetGridColumns applies it.
    ''' </summary>
    Private _Groups As ArrayList
    ''' <summary>
    ''' Displayed columns as ListColumn entries, each pairing a field with a width and a summary
    ''' string. SetGridColumns matches them to grid columns by field reference.
    ''' </summary>
    Private _Columns As ArrayList
    Private _LoadingColumns As Boolean = False
    Private _EnableColorCoding As Boolean = False
    Private _ColumnTotals As Hashtable
    Private _ListFont As Font

    ''' <summary>
    ''' Column index restored from XML. SetGridColumns compares it with each grid column's Index
    ''' when it re-adds the saved sort.
    ''' </summary>
    Private _SortColumn As Integer
    ''' <summary>
    ''' Sort direction restored from XML, held as a SortIndicator value. SetGridColumns uses it to
    ''' choose between ascending and descending.
    ''' </summary>
    Private _SortOrder As Integer
    Private _FilterXML As String
    ''' <summary>
    ''' Right header text as it stood before the "(count)" prefix was added. The filter handler
    ''' rebuilds the header from this text, so repeated filtering does not stack prefixes.
    ''' </summary>
    Private _OriginalRightHeaderText As String

    ''' <summary>
    ''' True while SetGridColumns adds sorts and group-bys, so that grdData_LostFocus does not clear
    ''' or rebuild Groups during that work.
    ''' </summary>
    Private SuspendSortEvents As Boolean = False
    Private _ShowGridLines As Boolean = False

    Private Const SERIALIZEELEMENTNAME As String = "List"

    ''' <summary>
    ''' Collection bound last time. RefreshDisplay compares it by reference to choose between a full
    ''' reload and a column rebuild.
    ''' </summary>
    Private CurrentComponents As System.Collections.ICollection
    ''' <summary>
    ''' Index into the filtered, non-group rows of the next row Print will draw. It persists across
    ''' page calls and returns to 0 once every row is printed.
    ''' </summary>
    Private ListPos As Integer
    Private TotalRowPosition As Integer

    ''' <summary>
    ''' Get the UltraGrid 
    ''' </summary>
    ''' <value>UltraList.UltraGrid</value>
    ''' <returns>UltraList.UltraGrid</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property List() As Infragistics.Win.UltraWinGrid.UltraGrid
        Get
            Return grdData
        End Get
    End Property

    ''' <summary>
    ''' Used to temporarily suspend the ColuimnChanged Events when loading the columns.  This
    ''' optimizes the loading of the columns by preventing unnecessary changed events from being fired.
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <remarks>We need to set this to true during SetColumns or else the columns will be refreshed each time
    ''' a column is added to the dialog.</remarks>
    Private Property LoadingColumns() As Boolean
        Get
            Return _LoadingColumns
        End Get
        Set(ByVal Value As Boolean)
            _LoadingColumns = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets the name of the style of the display that this panel is using.
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>a string</returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property StyleType() As String
        Get
            Return "UltraList"
        End Get
    End Property

    Public Overrides ReadOnly Property StyleName() As String
        Get
            Return "UltraListControl"
        End Get
    End Property

    ''' <summary>
    ''' Builds a new properties editor on each read and hands it the current Columns, which may be
    ''' the component's default fields, before it loads its items.
    ''' </summary>
    Public Overrides ReadOnly Property PropertiesControl() As System.Windows.Forms.Control
        Get
            Dim ppc As New UltraListPropertiesControl(Me, Component)
            ppc.ExistingColumns = Columns
            ppc.LoadItems()
            Return ppc
        End Get
    End Property

    ''' <summary>
    ''' The font for the list
    ''' </summary>
    ''' <value>Font</value>
    ''' <returns>Font</returns>
    ''' <remarks></remarks>
    Public Property ListFont() As Font
        Get
            ' With no font assigned, the grid's own font is reported, so serialization always has
            ' a font to write.
            If _ListFont Is Nothing Then
                Return List.Font
            End If
            Return _ListFont
        End Get
        Set(ByVal Value As Font)
            _ListFont = Value
            ' The setter applies the stored font straight to the grid, so changes show at once.
            grdData.Font = ListFont
        End Set
    End Property

    Protected Property SortColumn() As Integer
        Get
            ' The getter reads live grid state: the index of the first entry in band 0's
            ' SortedColumns. That list also holds group-by columns, so the entry can be one of
            ' those.
            If List.DisplayLayout.Bands(0).SortedColumns.Count > 0 Then
                Return List.DisplayLayout.Bands(0).SortedColumns(0).Index
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal Value As Integer)
            ' The setter only stores the index for SetGridColumns to apply on the next bind. The
            ' getter keeps reporting the grid's live sort.
            _SortColumn = Value
        End Set
    End Property

    Protected Property SortOrder() As Infragistics.Win.UltraWinGrid.SortIndicator
        Get
            If List.DisplayLayout.Bands(0).SortedColumns.Count > 0 Then
                ' The direction comes from the same first sorted column that SortColumn reports.
                Return List.DisplayLayout.Bands(0).SortedColumns(0).SortIndicator
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal Value As Infragistics.Win.UltraWinGrid.SortIndicator)
            _SortOrder = Value
        End Set
    End Property

    Public Property ShowGridLines() As Boolean
        Get
            Return _ShowGridLines
        End Get
        Set(ByVal Value As Boolean)
            _ShowGridLines = Value
            ' Grid lines are drawn as solid cell borders and removed by setting the cell border
            ' style to None.
            If ShowGridLines Then
                List.DisplayLayout.Override.BorderStyleCell = UIElementBorderStyle.Solid
            Else
                List.DisplayLayout.Override.BorderStyleCell = UIElementBorderStyle.None
            End If
        End Set
    End Property


    Private ReadOnly Property OriginalRightHeaderText() As String
        Get
            Return _OriginalRightHeaderText
        End Get
    End Property

    Public Property FilterXML() As String
        Get
            Return _FilterXML
        End Get
        Set(ByVal Value As String)
            _FilterXML = Value
        End Set
    End Property

    Public Overrides Property Component() As IDataComponent
        Get
            Return MyBase.Component
        End Get
        Set(ByVal value As IDataComponent)
            MyBase.Component = value
        End Set
    End Property

    Public Property Columns() As ArrayList
        Get
            If _Columns Is Nothing Then
                _Columns = New ArrayList
            End If
            ' An empty list is replaced by the component's DefaultFields, so a new display starts
            ' with the component's default column set.
            If _Columns.Count = 0 AndAlso Not Component Is Nothing Then
                _Columns = Component.DefaultFields
            End If
            Return _Columns
        End Get
        Set(ByVal Value As ArrayList)
            _Columns = Value
        End Set
    End Property

    Public Property Groups() As System.Collections.ArrayList
        Get
            If _Groups Is Nothing Then
                _Groups = New ArrayList
            End If
            Return _Groups
        End Get
        Set(ByVal Value As System.Collections.ArrayList)
            _Groups = Value
        End Set
    End Property

    ''' <summary>
    ''' Get a list of the current object that are selected in the view
    ''' </summary>
    ''' <value>System.Collections.ICollection</value>
    ''' <returns>IComponents</returns>
    ''' <remarks></remarks>
    Private ReadOnly Property SelectedItems() As System.Collections.ICollection
        Get
            ' Collects the bound list object behind each selected row. The right-click handler
            ' passes these to the component's RightClickActions.
            Dim selectedColl As New Collection
            Dim Row As UltraGridRow
            For Each Row In grdData.Selected.Rows
                selectedColl.Add(Row.ListObject)
            Next
            Return selectedColl
        End Get
    End Property


    Private ReadOnly Property SelectedLVIItems() As System.Collections.ICollection
        Get
            ' Wraps each selected row's object in a ListViewItem with Tag set to the object and
            ' Selected set to True. Context menu handlers receive the selection in that form.
            Dim selectedColl As New Collection
            Dim Item As LVI
            Dim Row As UltraGridRow
            For Each Row In grdData.Selected.Rows
                Item = New LVI
                Item.Tag = Row.ListObject
                Item.Selected = True
                selectedColl.Add(Item)
            Next
            Return selectedColl
        End Get
    End Property

    Protected Overrides Sub InnerSerialize(ByRef xw As XmlWriter)
        ' The base state is written first. Everything after it goes into a "List" child element
        ' that InnerDeserialize reads back.
        MyBase.InnerSerialize(xw)

        xw.WriteStartElement(SERIALIZEELEMENTNAME)
        ' Sort values come from the live grid through the property getters, so with no sorted
        ' column both attributes are written as 0.
        xw.WriteAttributeString("SortColumn", SortColumn)
        xw.WriteAttributeString("SortOrder", SortOrder)
        xw.WriteAttributeString("FilterXML", FilterXML)

        xw.WriteAttributeString("ListFont", Globals.SerializeObject(ListFont))
        xw.WriteAttributeString("ShowGridLines", ShowGridLines)

        ' Columns and group-bys are written only when Columns has entries. Groups are therefore
        ' written only when columns are.
        If Not Columns Is Nothing AndAlso Columns.Count > 0 Then
            ' When the grid has bound columns, widths and summaries are taken from the grid.
            ' Otherwise they come from the ListColumn entries, with the summary written as "None".
            If List.DisplayLayout.Bands(0).Columns.Count > 0 Then
                Dim ug As UltraGridColumn
                For Each ug In List.DisplayLayout.Bands(0).Columns
                    xw.WriteStartElement("Column")
                    xw.WriteAttributeString("Width", ug.Width)

                    Dim sumtype As String = ""
                    ' Every band summary whose source column key matches adds its SummaryType name
                    ' and a pipe. For example, Sum and Average on one column build "Sum|Average|".
                    For Each s As SummarySettings In List.DisplayLayout.Bands(0).Summaries
                        If s.SourceColumn.Key = ug.Key Then
                            sumtype &= CType(s.SummaryType, Infragistics.Win.UltraWinGrid.SummaryType).ToString & "|"
                        End If
                    Next
                    ' "None" marks a column without summaries; SetGridColumns skips that value
                    ' when it rebuilds summaries.
                    If sumtype = "" Then
                        sumtype = "None"
                    Else
                        ' Drops the trailing pipe, so "Sum|Average|" becomes "Sum|Average", which
                        ' SetGridColumns splits again.
                        sumtype = sumtype.Substring(0, sumtype.Length - 1)
                    End If
                    xw.WriteAttributeString("SummaryType", sumtype)

                    xw.WriteStartElement("Field")
                    ' Each grid column's PropertyDescriptor is cast to Field, so every bound
                    ' column must come from a Field descriptor or this cast throws.
                    CType(ug.PropertyDescriptor, Field).MyField.Serialize(xw)
                    xw.WriteEndElement()

                    xw.WriteEndElement()
                Next
            Else
                If Not Columns Is Nothing AndAlso Columns.Count > 0 Then
                    Dim lc As ListColumn
                    For Each lc In Columns
                        ' Entries with no field are skipped, because there would be nothing to
                        ' serialize inside the Field element.
                        If Not lc.Field Is Nothing Then
                            xw.WriteStartElement("Column")
                            xw.WriteAttributeString("Width", lc.Width)

                            Dim sumtype As String = ""

                            sumtype = "None"
                            xw.WriteAttributeString("SummaryType", sumtype)

                            xw.WriteStartElement("Field")
                            lc.Field.Serialize(xw)
                            xw.WriteEndElement()

                            xw.WriteEndElement()
                        End If
                    Next
                End If
            End If
            Dim ugrp As UltraGridColumn
            ' Group-by columns are written in SortedColumns order, with their numeric
            ' SortIndicator. InnerDeserialize turns them back into Groups entries.
            For Each ugrp In List.DisplayLayout.Bands(0).SortedColumns
                If ugrp.IsGroupByColumn Then
                    xw.WriteStartElement("GroupBy")
                    xw.WriteAttributeString("Sort", ugrp.SortIndicator)
                    xw.WriteStartElement("Field")
                    CType(ugrp.PropertyDescriptor, Field).MyField.Serialize(xw)
                    xw.WriteEndElement()
                    xw.WriteEndElement()
                End If
            Next
        End If

        xw.WriteEndElement()
    End Sub

    Protected Overrides Sub InnerDeserialize(ByVal reader As System.Xml.XmlReader)
        MyBase.InnerDeserialize(reader)

        ' Existing columns are discarded before reading. If no Column elements follow, the Columns
        ' getter later falls back to the component's default fields.
        _Columns = New ArrayList

        ' Only a non-empty "List" element is read; an empty or different element leaves everything
        ' except the columns untouched.
        If reader.NodeType = XmlNodeType.Element AndAlso Not reader.IsEmptyElement AndAlso reader.LocalName = SERIALIZEELEMENTNAME Then
            Dim colWidth As Integer
            Dim sort As Integer
            Dim desc As String
            Dim fieldItem As IField
            Dim res As String
            Dim sorttypes As String
            Dim s1 As String = reader.Item("SortColumn")
            Dim s2 As String = reader.Item("SortOrder")
            ' Non-numeric attributes leave the previous sort values in place.
            If IsNumeric(s1) Then SortColumn = CInt(s1)
            If IsNumeric(s2) Then SortOrder = CInt(s2)


            FilterXML = reader.Item("FilterXML")

            Dim stmp As String = reader.Item("ShowGridLines")
            Dim btmp As Boolean = ShowGridLines
            ' Boolean.TryParse writes False into btmp when the text does not parse, so a missing
            ' attribute turns grid lines off.
            Boolean.TryParse(stmp, btmp)
            ShowGridLines = btmp

            Dim s As String = reader.Item("ListFont")
            If Not s Is Nothing AndAlso s.Length > 0 Then
                ' A font that cannot be deserialized is ignored, and the current font stays.
                Try
                    ListFont = CType(Globals.DeserializeObject(s), Font)
                Catch
                End Try
            End If

            Logging.WriteBeginDeserializationLoopToLog()
            ' Reads child elements until the end of "List" or "DisplayStyle" is reached, or an
            ' empty element with either name.
            Do
                reader.Read()
                Logging.WriteReaderToLog(reader)

                If reader.NodeType = XmlNodeType.Element Then
                    Logging.WriteBeginElementToLog(reader)
                    res = reader.LocalName
                    If (res = "Column") Then
                        ' The Width attribute string is converted implicitly to Integer, and the
                        ' raw SummaryType text is kept for SetGridColumns to split.
                        colWidth = reader.Item("Width")
                        desc = reader.Item("SummaryType")
                        Logging.WriteBeginDeserializationLoopToLog()
                        ' Advances to the Field element and lets the component deserialize it. The
                        ' loop stops at the end of a Field, Column or ACTFieldDescriptor element,
                        ' or at an empty element with one of those names.
                        Do
                            reader.Read()
                            Logging.WriteReaderToLog(reader)
                            If reader.NodeType = XmlNodeType.Element Then
                                Logging.WriteBeginElementToLog(reader)
                                sorttypes = reader.LocalName
                                If sorttypes = "Field" Then
                                    fieldItem = Component.DeserializeField(reader)
                                    ' A field the component cannot resolve yields Nothing, and
                                    ' that column is dropped.
                                    If Not fieldItem Is Nothing Then
                                        _Columns.Add(New ListColumn(fieldItem, colWidth, desc))
                                    End If
                                End If
                                Logging.WriteEndElementToLog(reader)
                            End If
                        Loop While Not ((reader.NodeType = XmlNodeType.EndElement OrElse reader.IsEmptyElement) AndAlso (reader.LocalName = "ACTFieldDescriptor" OrElse reader.LocalName = "Column" OrElse reader.LocalName = "Field"))
                        Logging.WriteEndDeserializationLoopToLog()
                    ElseIf res = "GroupBy" Then
                        sort = reader.Item("Sort")
                        Logging.WriteBeginDeserializationLoopToLog()
                        Do
                            reader.Read()
                            Logging.WriteReaderToLog(reader)
                            If reader.NodeType = XmlNodeType.Element Then
                                Logging.WriteBeginElementToLog(reader)
                                sorttypes = reader.LocalName
                                If sorttypes = "Field" Then
                                    fieldItem = Component.DeserializeField(reader)
                                    If Not fieldItem Is Nothing Then
                                        ' Group entries are appended to Groups without clearing it
                                        ' first. SetGridColumns then applies every entry the list
                                        ' holds.
                                        Groups.Add(New ListColumn(fieldItem, Width, sort))
                                    End If
                                End If
                                Logging.WriteEndElementToLog(reader)
                            End If
                        Loop While Not ((reader.NodeType = XmlNodeType.EndElement OrElse reader.IsEmptyElement) AndAlso (reader.LocalName = "ACTFieldDescriptor" OrElse reader.LocalName = "GroupBy" OrElse reader.LocalName = "Field"))
                        Logging.WriteEndDeserializationLoopToLog()
                    End If
                    Logging.WriteEndElementToLog(reader)
                End If

            Loop While Not ((reader.NodeType = XmlNodeType.EndElement OrElse reader.IsEmptyElement) AndAlso (reader.LocalName = SERIALIZEELEMENTNAME OrElse reader.LocalName = "DisplayStyle"))
            Logging.WriteEndDeserializationLoopToLog()
        End If
    End Sub

    ''' <summary>
    ''' Overridable hook that returns Nothing. InnerDeserialize calls Component.DeserializeField,
    ''' not this function.
    ''' </summary>
    Protected Overridable Function DeserializeField(ByVal reader As System.Xml.XmlReader) As IField
        Return Nothing
    End Function


    Private Sub grdData_AfterSortChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BandEventArgs) Handles grdData.AfterSortChange
        ' Runs the LostFocus logic at once, so Groups and the sort values track the grid as soon
        ' as the user changes a sort.
        grdData_LostFocus(Nothing, Nothing)
        GC.Collect()
    End Sub


    Private Sub grdData_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdData.LostFocus
        ' If a sort event fires while SetGridColumns is enumerating Groups, clearing the list here
        ' would change it mid-loop, so the rebuild waits until loading ends.
        If Not SuspendSortEvents Then
            Groups.Clear()
            Dim Col As Infragistics.Win.UltraWinGrid.UltraGridColumn
            Dim listcol As ListColumn
            For Each Col In List.DisplayLayout.Bands(0).SortedColumns
                ' Group-by columns become ListColumn entries that keep their current width and
                ' sort indicator.
                If Col.IsGroupByColumn Then
                    'group
                    listcol = New ListColumn(CType(Col.PropertyDescriptor, Field).MyField, Col.Width, Col.SortIndicator)
                    Groups.Add(listcol)
                Else
                    ' For the non-group sorted columns, the last one visited sets the stored
                    ' index. Only Ascending and Descending are copied; any other indicator leaves
                    ' the stored order as it was.
                    SortColumn = Col.Index
                    If Col.SortIndicator = UltraWinGrid.SortIndicator.Ascending Then SortOrder = UltraWinGrid.SortIndicator.Ascending
                    If Col.SortIndicator = UltraWinGrid.SortIndicator.Descending Then SortOrder = UltraWinGrid.SortIndicator.Descending
                End If
            Next
        End If
    End Sub

    Private Sub UltraList_ParentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ParentChanged
        ' The two header buttons are added whenever a parent panel is set. Close removes them
        ' using the same names and handlers.
        If ParentPanel Is Nothing = False Then

            ParentPanel.AddButtonToHeader("ExportToExcel", "Export To Excel", My.Resources.ExcelExport, AddressOf ExportToExcel_Click, My.Resources.HelperPopupExportToExcelImage, My.Resources.HelperPopupExportToExcel)
            ParentPanel.AddButtonToHeader("ToggleGroupView", "Toggle Group View", My.Resources.InsertRow, AddressOf ToggleGroupView_Click, My.Resources.HelperPopupListGroupImage, My.Resources.HelperPopupListGroup)
        End If
    End Sub

    Private Sub ExportToExcel_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim dlg As SaveFileDialog
        Dim exporter As New Infragistics.Win.UltraWinGrid.ExcelExport.UltraGridExcelExporter

        dlg = New SaveFileDialog
        ' Suggests "<panel title> Export.xls" on the desktop and restricts the dialog to .xls
        ' files.
        dlg.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        dlg.FileName = ParentPanel.Title & " Export.xls"
        dlg.Filter = "(*.xls)|*.xls"

        If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            Try
                exporter.Export(grdData, dlg.FileName)
                ' After a successful export, the file is opened with the shell's associated
                ' program.
                System.Diagnostics.Process.Start(dlg.FileName)
            Catch ex As System.IO.IOException
                ' A locked target file is recognised by its message text and logged at info level;
                ' other IO errors are logged as errors. No message is shown to the user in either
                ' case.
                If ex.Message.Contains("being used by another process") Then
                    Logging.WriteToLog("The file is already open by another program.  Make sure that the file is closed and try again.  " & ex.Message, Logging.DiagnosticLevel.InfoLog)
                Else
                    Logging.WriteToLog("There was an unexpected error creating the excel spreadsheet.  " & ex.ToString, Logging.DiagnosticLevel.ErrorLog)
                End If
            Catch ex As Exception
                Logging.WriteToLog("There was an error exporting the data to excel.  " & ex.ToString, Logging.DiagnosticLevel.ErrorLog)
            End Try
        End If

    End Sub

    Private Sub ToggleGroupView_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Each click flips band layout between OutlookGroupBy, which shows the group-by area, and
        ' plain Vertical.
        If List.DisplayLayout.ViewStyleBand = ViewStyleBand.OutlookGroupBy Then
            List.DisplayLayout.ViewStyleBand = ViewStyleBand.Vertical
        Else
            List.DisplayLayout.ViewStyleBand = ViewStyleBand.OutlookGroupBy
        End If
    End Sub


    Private Sub grdData_AfterColPosChanged(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.AfterColPosChangedEventArgs) Handles grdData.AfterColPosChanged
        Dim lc As ListColumn
        ' Only resizes are handled. The width is copied to the ListColumn whose Field is the same
        ' object as the resized column's field, so the width survives rebinding and serialization.
        If e.PosChanged = PosChanged.Sized Then
            If Not Columns Is Nothing Then
                For Each lc In Columns
                    If lc.Field Is CType(e.ColumnHeaders(0).Column.PropertyDescriptor, Field).MyField Then
                        lc.Width = e.ColumnHeaders(0).Column.Width
                    End If
                Next
            End If
        End If

    End Sub

    Private Sub grdData_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdData.DoubleClick
        ' Double-click passes the first selected row's object to the component. It does nothing
        ' when no component is set, no row is selected, or the row has no object.
        If Not Component Is Nothing Then
            If grdData.Selected.Rows.Count > 0 Then
                If Not grdData.Selected.Rows(0).ListObject Is Nothing Then
                    Component.DoubleClickAction(grdData.Selected.Rows(0).ListObject)
                End If
            End If
        End If
    End Sub

    Private Sub grdData_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grdData.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' The menu is rebuilt on every right-click, and only when rows are selected. It is
            ' shown even when the component offers no actions.
            If grdData.Selected.Rows.Count > 0 Then
                ContextMenu1.Items.Clear()
                Dim l As List(Of RightClickAction) = ParentPanel.Component.RightClickActions(SelectedItems)
                If Not ParentPanel.Component Is Nothing AndAlso Not l Is Nothing Then
                    For Each rca As RightClickAction In l
                        Dim item As ToolStripItem = ContextMenu1.Items.Add(rca.Name, Nothing, AddressOf ContextMenu_Click)
                        ' The action is stored in the item's Tag so ContextMenu_Click can find it.
                        item.Tag = rca
                    Next
                End If
                ContextMenu1.Show(grdData, e.Location)
            End If
        End If

    End Sub

    Private Sub ContextMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim item As ToolStripItem = CType(sender, ToolStripItem)
        Dim rca As RightClickAction = CType(item.Tag, RightClickAction)
        ' The handler receives the clicked item's text and the ListViewItem wrappers of the
        ' selection. The panel data is then refreshed so the effects of the action show.
        rca.Handler.Invoke(rca, New RightClickAction.RightClickActionEventArgs(item.Text, SelectedLVIItems))
        ParentPanel.BeginRefreshData(True)
    End Sub

    Private Sub grdData_AfterRowFilterChanged(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.AfterRowFilterChangedEventArgs) Handles grdData.AfterRowFilterChanged
        Dim s As New System.Text.StringBuilder
        ' Writes each column filter that has conditions into a GridFilter XML document, in the
        ' format SetGridFilters reads back.
        Dim r As New System.Xml.XmlTextWriter(New System.IO.StringWriter(s))
        r.WriteStartElement("GridFilter")
        For Each colFilter As ColumnFilter In grdData.DisplayLayout.Bands(0).ColumnFilters
            If colFilter.FilterConditions.Count > 0 Then
                r.WriteStartElement("ColumnFilter")
                ' Columns are identified by header caption, and SetGridFilters matches on that
                ' same caption.
                r.WriteAttributeString("Column", colFilter.Column.Header.Caption)
                ' The enum value is converted implicitly to its numeric string; SetGridFilters
                ' reads it back with CInt.
                r.WriteAttributeString("LogicalOperator", colFilter.LogicalOperator)
                For Each condition As FilterCondition In colFilter.FilterConditions
                    r.WriteStartElement("FilterCondition")
                    ' DBNull is written as the marker "(DBNull)", which SetGridFilters turns back
                    ' into DBNull. Other values are stored as text and come back as strings.
                    If condition.CompareValue Is System.DBNull.Value Then
                        r.WriteAttributeString("CompareValue", "(DBNull)")
                    ElseIf condition.CompareValue Is Nothing = False Then
                        r.WriteAttributeString("CompareValue", condition.CompareValue.ToString())
                    Else
                        r.WriteAttributeString("CompareValue", condition.CompareValue)
                    End If
                    ' The comparison operator is stored as a number, which SetGridFilters reads
                    ' back with CInt.
                    r.WriteAttributeString("ComparisonOperator", condition.ComparisionOperator)
                    r.WriteEndElement()
                Next
                r.WriteEndElement()
            End If
        Next
        r.WriteEndElement()
        FilterXML = s.ToString()

        Dim originaltext As String = ParentPanel.RightHeaderText

        ' Rebuilds the header from the visible row count and the text saved at load time. For
        ' example, 42 visible rows and a saved text of "Open" give "(42) - Open". When the saved
        ' text is four spaces, no " - " is added.
        ParentPanel.RightHeaderText = "(" & grdData.Rows.VisibleRowCount & ")" & IIf(OriginalRightHeaderText = "    ", "", " - ") & OriginalRightHeaderText

        GC.Collect()
    End Sub

    Public Overrides Function IsDisplayStyleAllowed(ByVal Panel As BasePanel) As Boolean
        ' Returns False for every panel passed in.
        Return False
    End Function

    Public Overrides Sub Close()
        MyBase.Close()

        If Not ParentPanel Is Nothing Then
            ' Removes the buttons added in UltraList_ParentChanged, matching them by name and
            ' handler.
            ParentPanel.RemoveHeaderButton("ExportToExcel", AddressOf ExportToExcel_Click)
            ParentPanel.RemoveHeaderButton("ToggleGroupView", AddressOf ToggleGroupView_Click)
        End If
    End Sub

    Public Overrides Sub RefreshDisplay(ByVal Components As System.Collections.ICollection)
        ' A Nothing collection leaves the grid as it is.
        If Not Components Is Nothing Then

            'sets headers color according to settings
            Try
                ' Header, summary footer and group-by row colours follow the host dashboard's
                ' three colours and text colour.
                grdData.DisplayLayout.Override.HeaderAppearance.BackColor = ParentPanel.HostDashboard.Color1
                grdData.DisplayLayout.Override.HeaderAppearance.BackColor2 = ParentPanel.HostDashboard.Color2
                grdData.DisplayLayout.Override.HeaderAppearance.ForeColor = ParentPanel.HostDashboard.TextColor
                grdData.DisplayLayout.Override.SummaryFooterCaptionAppearance.BackColor = ParentPanel.HostDashboard.Color3
                grdData.DisplayLayout.Override.SummaryFooterCaptionAppearance.BackColor2 = ParentPanel.HostDashboard.Color2
                grdData.DisplayLayout.Override.SummaryFooterCaptionAppearance.ForeColor = ParentPanel.HostDashboard.TextColor
                grdData.DisplayLayout.Override.GroupByRowAppearance.BackColor = ParentPanel.HostDashboard.Color1
                grdData.DisplayLayout.Override.GroupByRowAppearance.BackColor2 = ParentPanel.HostDashboard.Color2
                grdData.DisplayLayout.Override.GroupByRowAppearance.ForeColor = ParentPanel.HostDashboard.TextColor

                grdData.DisplayLayout.Override.SummaryValueAppearance.BackColor = System.Drawing.Color.Transparent

                grdData.DisplayLayout.Override.SummaryValueAppearance.TextHAlign = Infragistics.Win.HAlign.Right
            Catch ex As Exception
                'swallow since it probably means that the objects this references are not yet available.
            End Try

            ' A different collection object takes the full load path. The same object keeps its
            ' items but gets a fresh set of descriptors built from Columns.
            If Not CurrentComponents Is Components Then
                'changing data, 
                CurrentComponents = Components
                LoadDataIntoCollection(Components)
            Else
                'refreshing data
                Dim typedList As ComponentModel.ITypedList = grdData.DataSource
                If Not typedList Is Nothing Then
                    ' The grid is unbound before the descriptors change and bound again
                    ' afterwards, so it rereads the property list.
                    grdData.DataSource = Nothing
                    grdData.DataBind()
                    ParentPanel.StatusText = "Setting Columns"
                    ' Relies on GetItemProperties(Nothing) returning the same mutable collection
                    ' on each call, since descriptors are cleared and added through it.
                    typedList.GetItemProperties(Nothing).Clear()
                    For Each lc As ListColumn In Columns
                        typedList.GetItemProperties(Nothing).Add(New Field(lc.Field, "", Nothing))
                    Next
                    ParentPanel.StatusText = "Preparing View"
                    ' Binding must come before SetGridColumns, which walks the band columns that
                    ' binding creates. Filters follow the columns because they are matched by
                    ' caption.
                    grdData.DataSource = typedList
                    grdData.DataBind()
                    SetGridColumns()
                    SetGridFilters(FilterXML)
                End If
                ParentPanel.StatusText = ""
            End If
        End If
    End Sub

    Private Delegate Sub aLoadDataIntoCollection(ByVal components As System.Collections.ICollection)
    Private Sub LoadDataIntoCollection(ByVal components As System.Collections.ICollection)
        ParentPanel.StatusText = "Loading Data Into Collection"

        Try
            ' Unbinding first clears the previous layout; any failure while doing so is ignored.
            grdData.DataSource = Nothing
            grdData.DataBind()
        Catch
        End Try

        Dim isTyped As Boolean
        ' A collection that implements ITypedList is bound directly and gets its field descriptors
        ' added to its own property list. Any other collection is copied into a BindingListView.
        If Not components.GetType.GetInterface("ITypedList") Is Nothing Then
            isTyped = True
        End If

        Dim blv As New BindingListView(Of Object)
        If Not isTyped Then
            ParentPanel.StatusText = "Setting Columns"
            If Not Columns Is Nothing Then
                For Each lc As ListColumn In Columns
                    ' ListColumn entries without a field get no descriptor on the untyped path.
                    If Not lc.Field Is Nothing Then
                        blv.GetItemProperties(Nothing).Add(New Field(lc.Field, "", Nothing))
                    End If
                Next
            End If
        Else
            ParentPanel.StatusText = "Setting Columns"
            If Not Columns Is Nothing Then
                For Each lc As ListColumn In Columns
                    ' On the typed path, a descriptor is added for every column, including any
                    ' with no field.
                    CType(components, ComponentModel.ITypedList).GetItemProperties(Nothing).Add(New Field(lc.Field, "", Nothing))
                Next
            End If
        End If


        Try
            If Not isTyped Then
                Dim c As Long = 0
                ParentPanel.ShowProgressBar(True)
                ' The bar maximum is the item count, and the value is updated only on every fifth
                ' item. For example, 12 items update the bar at 5 and 10, and the bar is hidden
                ' after the loop.
                ParentPanel.SetProgressBarMax(components.Count)

                ParentPanel.SetProgressBarValue(c)
                For Each o As Object In components
                    blv.Add(o)
                    c += 1
                    If c Mod 5 = 0 Then
                        ParentPanel.SetProgressBarValue(c)
                    End If
                Next
            End If

            ParentPanel.StatusText = "Preparing View"
            If Not isTyped Then
                grdData.DataSource = blv
            Else
                grdData.DataSource = components
            End If
            grdData.DataBind()
            SetGridColumns()
            SetGridFilters(FilterXML)

            Dim rht As String = ParentPanel.RightHeaderText
            ' Captures the header before the count prefix is added, so filter changes can rebuild
            ' the header from it.
            _OriginalRightHeaderText = rht
            ' Sets the caption used for the band's summary footers.
            List.DisplayLayout.Bands(0).SummaryFooterCaption = "Totals [GROUPBYROWVALUE]"

            ParentPanel.RightHeaderText = "(" & grdData.Rows.VisibleRowCount & ")" & IIf(rht = "    ", "", " - ") & rht

        Catch ex As Exception
            ' Any failure while binding is logged, and the grid keeps whatever state it reached.
            Logging.WriteToLog("Error loading data into collection: " & ex.ToString, Logging.DiagnosticLevel.ErrorLog)
        End Try

        Try
            ' The progress bar is hidden and the status cleared even after a failure; errors from
            ' the panel here are ignored.
            ParentPanel.ShowProgressBar(False)
            ParentPanel.StatusText = ""
        Catch
        End Try
    End Sub


    Private Sub LoadDataIntoCollectionComplete(ByVal result As IAsyncResult)
        Dim ret As BindingListView(Of Object) = CType(result.AsyncState, BindingListView(Of Object))
        BindData(ret)
    End Sub

    Private Sub BindData(ByVal blv As BindingListView(Of Object))

    End Sub


    Private Sub SetGridColumns()
        ' Sorts added below can fire grid events; this flag keeps grdData_LostFocus from
        ' rebuilding Groups until the end.
        SuspendSortEvents = True

        For Each Col As Infragistics.Win.UltraWinGrid.UltraGridColumn In grdData.DisplayLayout.Bands(0).Columns
            Dim colField As Field = CType(Col.PropertyDescriptor, Field)

            Col.Header.Appearance.TextHAlign = HAlign.Left
            ' Picks the column style from the field's data type. Numeric, decimal and currency
            ' columns are right aligned; integers use "#,##0" and text columns wrap.
            Select Case CType(colField.DataType, IField.DataTypes)
                Case Is = IField.DataTypes.DOB
                    Col.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Date
                Case Is = IField.DataTypes.DateTime
                    Col.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DateTime
                Case Is = IField.DataTypes.TimeDuration
                    Col.Style = UltraWinGrid.ColumnStyle.Time
                Case Is = IField.DataTypes.Number
                    Col.Style = UltraWinGrid.ColumnStyle.Integer
                    Col.Header.Appearance.TextHAlign = HAlign.Right
                    Col.Format = "#,##0"
                    Col.CellAppearance.TextHAlign = HAlign.Right
                Case Is = IField.DataTypes.DecimalNumber
                    Col.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Double
                    Col.CellAppearance.TextHAlign = HAlign.Right
                    Col.Header.Appearance.TextHAlign = HAlign.Right
                Case Is = IField.DataTypes.Currency
                    Dim nfi As Globalization.NumberFormatInfo = Globalization.NumberFormatInfo.CurrentInfo
                    ' Builds the format from the culture's currency pattern by padding the
                    ' template with zeros to 6 plus PrecisionRight characters. With pattern 0,
                    ' precision 2 and a symbol of "$", "#,###." becomes "$#,###.00".
                    If nfi.CurrencyPositivePattern = 0 Then '$n
                        Col.Format = nfi.CurrencySymbol & "#,###.".PadRight(6 + colField.PrecisionRight, "0"c)
                    ElseIf nfi.CurrencyPositivePattern = 1 Then 'n$
                        Col.Format = "#,##0.".PadRight(6 + colField.PrecisionRight, "0"c) & nfi.CurrencySymbol
                    ElseIf nfi.CurrencyPositivePattern = 2 Then '$ n
                        Col.Format = nfi.CurrencySymbol & " #,##0.".PadRight(6 + colField.PrecisionRight, "0"c)
                    ElseIf nfi.CurrencyPositivePattern = 3 Then 'n $
                        Col.Format = "#,##0.".PadRight(6 + colField.PrecisionRight, "0"c) & " " & nfi.CurrencySymbol
                    End If
                    Col.CellAppearance.TextHAlign = HAlign.Right
                    Col.Header.Appearance.TextHAlign = HAlign.Right
                    Col.Style = UltraWinGrid.ColumnStyle.Currency
                Case Is = IField.DataTypes.Text
                    Col.CellMultiLine = Infragistics.Win.DefaultableBoolean.True
                Case Is = IField.DataTypes.Boolean
                    Col.Style = UltraWinGrid.ColumnStyle.CheckBox
            End Select

            'if in Columns, set width, as well as totals
            For Each lc As ListColumn In Columns
                If lc.Field Is CType(Col.PropertyDescriptor, Field).MyField Then
                    Col.Width = lc.Width

                    Dim d As String = lc.SummaryType
                    If Not d Is Nothing AndAlso d <> "None" Then
                        ' Each pipe-separated name becomes a summary keyed by column key plus
                        ' type. A column keyed "Amount" with "Sum|Average" gets "AmountSum" and
                        ' "AmountAverage". Enum.Parse throws on a name that is not a SummaryType.
                        Dim ds As String() = d.Split("|"c)
                        For Each s1 As String In ds
                            Dim summary As UltraWinGrid.SummarySettings = grdData.DisplayLayout.Bands(0).Summaries.Add(Col.Key & s1, [Enum].Parse(GetType(UltraWinGrid.SummaryType), s1), Col)
                            ' Decimal totals show PrecisionRight decimal places: precision 2 with
                            ' Sum gives "Sum = {0:#,##0.00}", and precision 0 gives "{0:#,##0}".
                            ' Currency totals put a literal $ before the number.
                            If colField.DataType = IField.DataTypes.DecimalNumber Then
                                Dim id As String = "".PadLeft(lc.Field.PrecisionRight, "0"c)
                                summary.DisplayFormat = s1 & " = {0:#,##0" & If(lc.Field.PrecisionRight > 0, ".", "") & id & "}"
                            ElseIf colField.DataType = IField.DataTypes.Currency Then
                                Dim id As String = "".PadLeft(lc.Field.PrecisionRight, "0"c)
                                summary.DisplayFormat = s1 & " = {0:$#,##0" & If(lc.Field.PrecisionRight > 0, ".", "") & id & "}"
                            ElseIf colField.DataType = IField.DataTypes.Number Then
                                summary.DisplayFormat = s1 & " = {0:#,##0}"
                            End If
                        Next

                    End If
                End If
            Next

            ' Re-adds the stored sort as a normal sort, not a group-by, descending only when the
            ' stored order is Descending. With no restored sort, _SortColumn is 0 and the column
            ' at index 0 gets a sort added.
            If Col.Index = _SortColumn Then
                Col.Band.SortedColumns.Add(Col.Key, _SortOrder = UltraWinGrid.SortIndicator.Descending, False)
            End If
        Next

        'if in Groups, set this column as groupby
        For Each lc As ListColumn In Groups
            'group by code
            grdData.DisplayLayout.ViewStyleBand = ViewStyleBand.OutlookGroupBy
            grdData.DisplayLayout.ViewStyleBand = ViewStyleBand.OutlookGroupBy
            For Each column As UltraWinGrid.UltraGridColumn In grdData.DisplayLayout.Bands(0).Columns
                Dim f As Field = CType(column.PropertyDescriptor, Field)
                If lc.Field.DisplayName = f.DisplayName Then
                    'add to group by list 
                    column.Band.SortedColumns.Add(column.Key, False, True)
                    column.SortIndicator = CType(lc.SortIndicator, Global.Infragistics.Win.UltraWinGrid.SortIndicator)
                End If
            Next
        Next

        ' From here on, sort events rebuild Groups again.
        SuspendSortEvents = False
    End Sub

    Private Sub SetGridFilters(ByVal XMLString As String)
        ' Nothing or an empty string means no filters were saved.
        If XMLString Is Nothing OrElse XMLString.Length = 0 Then Exit Sub 'nothing to do

        Dim xr As XmlReader
        Dim xrs As XmlReaderSettings
        Dim tmp As String
        Dim gridcolumn As Infragistics.Win.UltraWinGrid.UltraGridColumn
        Dim logicalop As Infragistics.Win.UltraWinGrid.FilterLogicalOperator
        Dim newCondition As Infragistics.Win.UltraWinGrid.FilterCondition
        Dim value As Object
        Dim compareoperator As Infragistics.Win.UltraWinGrid.FilterComparisionOperator
        Dim colFilter As Infragistics.Win.UltraWinGrid.ColumnFilter

        xrs = New XmlReaderSettings
        xr = XmlReader.Create(New StringReader(XMLString), xrs)
        Dim res As String
        Do
            xr.Read()
            If xr.NodeType = XmlNodeType.Element Then
                res = xr.LocalName
                If res = "GridFilter" Then
                    Do
                        xr.Read()
                        'should be new condition
                        If xr.NodeType = XmlNodeType.Element AndAlso xr.LocalName = "ColumnFilter" Then
                            ' The target column is found by header caption, and the last column
                            ' with that caption wins. Conditions for an unknown caption are
                            ' skipped by the outer loop, because they are not ColumnFilter
                            ' elements.
                            tmp = xr.Item("Column")
                            gridcolumn = Nothing

                            ' CInt throws when the LogicalOperator attribute is missing or not
                            ' numeric. The filter handler always writes it as a number.
                            logicalop = CType(CInt(xr.Item("LogicalOperator")), Global.Infragistics.Win.UltraWinGrid.FilterLogicalOperator)

                            For Each c As UltraGridColumn In grdData.DisplayLayout.Bands(0).Columns
                                If tmp = c.Header.Caption Then
                                    gridcolumn = c
                                End If
                            Next

                            If Not gridcolumn Is Nothing Then
                                colFilter = grdData.DisplayLayout.Bands(0).ColumnFilters(gridcolumn)
                                colFilter.LogicalOperator = logicalop
                                Do
                                    xr.Read()
                                    If xr.NodeType = XmlNodeType.Element AndAlso xr.LocalName = "FilterCondition" Then
                                        value = xr.Item("CompareValue")
                                        ' The "(DBNull)" marker turns back into DBNull. Any other
                                        ' value stays a string.
                                        If value = "(DBNull)" Then value = System.DBNull.Value
                                        compareoperator = CType(CInt(xr.Item("ComparisonOperator")), Global.Infragistics.Win.UltraWinGrid.FilterComparisionOperator)
                                        newCondition = New FilterCondition(compareoperator, value)
                                        ' Conditions are added to whatever the column filter
                                        ' already holds; nothing is cleared first.
                                        colFilter.FilterConditions.Add(newCondition)
                                    End If
                                Loop While Not (xr.NodeType = XmlNodeType.EndElement AndAlso xr.LocalName = "ColumnFilter" OrElse xr.NodeType = XmlNodeType.None)
                            End If
                        End If
                    Loop While Not (xr.NodeType = XmlNodeType.EndElement AndAlso xr.LocalName = "GridFilter" OrElse xr.NodeType = XmlNodeType.None)
                End If
            End If
        Loop While xr.NodeType <> XmlNodeType.None

    End Sub



    ''' <summary>
    ''' Draws the filtered data rows from pa.PrintPosition downward. It returns True when another
    ''' page is needed and False once every row is drawn, carrying progress in ListPos.
    ''' </summary>
    Public Overrides Function Print(ByRef e As System.Drawing.Printing.PrintPageEventArgs, _
                ByRef pa As PrintProvider.PrintEventArgs) As Boolean

        Dim g As Graphics = pa.Graphics
        Dim y As Single = pa.PrintPosition

        If y >= e.MarginBounds.Bottom Then
            'The current page is already full, return True indicating that more space is needed.
            Return True
        End If

        Dim yo As Single = y
        Dim lvi As UltraWinGrid.UltraGridRow
        Dim ColumnX() As Single
        Dim scaleFactor As Single
        Dim i As Integer
        Dim drawBg As Boolean
        Dim drawOnPage As Boolean
        Dim sf As StringFormat
        Dim printFont As Font
        Dim dx As Single


        ' ColumnX has one slot more than there are columns, so the last slot can hold the right
        ' edge of the final column.
        ReDim ColumnX(0 To grdData.DisplayLayout.Bands(0).Columns.Count)
        sf = New StringFormat

        'First draw the column headers       
        For i = 0 To grdData.DisplayLayout.Bands(0).Columns.Count - 1
            ColumnX(i) = dx
            dx = dx + grdData.DisplayLayout.Bands(0).Columns(i).Width
        Next

        '# Calculate Scale
        scaleFactor = e.MarginBounds.Width / dx

        '# Adjust Widths
        For i = 0 To ColumnX.Length - 1
            ColumnX(i) *= scaleFactor
            ColumnX(i) += e.MarginBounds.Left
        Next
        dx *= scaleFactor
        ColumnX(ColumnX.Length - 1) = dx + e.MarginBounds.Left

        printFont = New Font(Me.Font.FontFamily, Me.Font.Size, FontStyle.Bold Or FontStyle.Underline)

        sf.Alignment = StringAlignment.Near

        Try
            Dim headerText As String = ""
            For i = 0 To grdData.DisplayLayout.Bands(0).Columns.Count - 1
                ' Columns narrower than 10 units after scaling are left out of both the header and
                ' the rows.
                If ColumnX(i + 1) - ColumnX(i) > 10 Then
                    headerText = grdData.DisplayLayout.Bands(0).Columns(i).Header.Caption
                    g.DrawString(headerText, printFont, Brushes.Black, _
                                 New RectangleF(ColumnX(i), _
                                                y, _
                                                ColumnX(i + 1) - ColumnX(i), _
                                                g.MeasureString(headerText, printFont).Height), _
                                 sf)
                End If
            Next

            If Not String.IsNullOrEmpty(headerText) Then
                ' Advances by the height of the last header caption drawn, measured with the
                ' regular font.
                y += g.MeasureString(headerText, Me.Font).Height
            End If
        Catch ex As Exception
            ' Printing errors are shown in a message box that includes every inner exception, and
            ' printing goes on without a header.
            Dim msg As String = "The following exception occurred: " & ex.ToString & vbCrLf
            While Not ex.InnerException Is Nothing
                msg &= "--------------------------------" & vbCrLf
                msg &= "The following InnerException reported: " & ex.InnerException.ToString & vbCrLf
                ex = ex.InnerException
            End While
            MsgBox(msg)
        End Try
        printFont = New Font(Me.Font.FontFamily, Me.Font.Size, FontStyle.Regular)
        sf.Alignment = StringAlignment.Near

        drawBg = True
        drawOnPage = True

        ' The loop counter is the ListPos field itself, so it resumes where the previous page
        ' stopped. Only data rows that pass the filters are included; group-by rows are not.
        For ListPos = ListPos To grdData.DisplayLayout.Rows.GetFilteredInNonGroupByRows.Length - 1

            lvi = grdData.DisplayLayout.Rows.GetFilteredInNonGroupByRows(ListPos)

            'Calculate the required height of the item
            Dim rowheight As Single = 0.0!

            For i = 0 To grdData.DisplayLayout.Bands(0).Columns.Count - 1
                If ColumnX(i + 1) - ColumnX(i) > 10 Then
                    ' The row's height is the tallest wrapped cell text among the printed columns.
                    rowheight = System.Math.Max(rowheight, _
                    g.MeasureString(lvi.Cells(i).Text, Me.Font, ColumnX(i + 1) - ColumnX(i)).Height)
                End If
            Next

            ' drawOnPage is True only for the first row of this call. A row that does not fit
            ' pushes printing to the next page, except when it is the first row; that row is
            ' clipped to the space left and drawn.
            If y + rowheight > e.MarginBounds.Bottom Then

                If rowheight < e.MarginBounds.Height - y Then

                    If Not drawOnPage Then
                        'The item is too long to fit on any page or must fit on an empty page,
                        ' draw it despite of it will be clipped. Otherwise go to the next page.
                        Return True
                    End If

                Else
                    If drawOnPage Then
                        rowheight = e.MarginBounds.Bottom - y
                    Else
                        Return True
                    End If
                End If
            End If

            'Draw the background when necessary
            If pa.PrintOptions.ListItemSeparator = "Shaded" Then
                ' Shading alternates per row, starting with a shaded row at the top of each page.
                If drawBg Then
                    g.FillRectangle(Brushes.LightGray, New RectangleF(e.MarginBounds.Left, y, e.MarginBounds.Right - e.MarginBounds.Left, rowheight))
                End If

                drawBg = Not drawBg
            End If
            Dim subitem As String
            Dim itemDisplayText As String

            For i = 0 To grdData.DisplayLayout.Bands(0).Columns.Count - 1

                If ColumnX(i + 1) - ColumnX(i) > 10 Then
                    subitem = lvi.Cells(i).Text
                    ' Cell text is cut to 1000 characters and given a "..." suffix. Text of
                    ' exactly 1000 characters also gets the suffix.
                    itemDisplayText = subitem.Substring(0, System.Math.Min(subitem.Length, 1000))
                    If itemDisplayText.Length = 1000 Then
                        itemDisplayText &= "..."
                    End If

                    g.DrawString(itemDisplayText, _
                    printFont, _
                    Brushes.Black, _
                    New RectangleF(ColumnX(i), _
                                   y, _
                                   ColumnX(i + 1) - ColumnX(i), _
                                   rowheight), _
                    sf)
                End If
            Next

            y += rowheight

            'Draw a separator line when necessary
            If pa.PrintOptions.ListItemSeparator = "Line" Then
                g.DrawLine(Pens.LightGray, e.MarginBounds.Left, y, e.MarginBounds.Right, y)
                ' The separator line takes one unit of vertical space.
                y += 1
            End If

            If y >= e.MarginBounds.Bottom Then
                ' Return skips the loop's own increment, so ListPos is advanced here and the next
                ' page starts at the following row.
                ListPos += 1
                Return True    'There are more items to print
            End If

            ' After the first row has been drawn, a later row that does not fit ends the page.
            drawOnPage = False

        Next

        ' Leaves the print position below the list for later content and resets ListPos so the
        ' next print starts from the first row.
        pa.PrintPosition = y
        ListPos = 0
        Return False   ' There are no more items to print

    End Function


    Private Sub grdData_CellDataError(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellDataErrorEventArgs) Handles grdData.CellDataError

    End Sub

    Private Sub grdData_AfterSummaryDialog(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.AfterSummaryDialogEventArgs) Handles grdData.AfterSummaryDialog
        ' After the summary dialog closes, each summary on that column is reformatted. Double
        ' columns show two decimals and Integer columns show none; other styles keep their current
        ' format.
        For Each summary As SummarySettings In grdData.DisplayLayout.Bands(0).Summaries
            If e.Column Is summary.SourceColumn Then
                If e.Column.Style = ColumnStyle.Double Then
                    summary.DisplayFormat = CType(summary.SummaryType, Global.Infragistics.Win.UltraWinGrid.SummaryType).ToString & " = {0:#,##0.00}"
                ElseIf e.Column.Style = ColumnStyle.Integer Then
                    summary.DisplayFormat = CType(summary.SummaryType, Global.Infragistics.Win.UltraWinGrid.SummaryType).ToString & " = {0:#,##0}"
                End If
            End If
        Next
    End Sub
End Class
