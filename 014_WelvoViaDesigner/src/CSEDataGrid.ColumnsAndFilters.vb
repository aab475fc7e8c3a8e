' Sets up an Infragistics UltraGrid bound to Act framework data and keeps the saved column layout
' in step with what the user does to it. CreateColumnsInGrid styles each bound column by its Act
' field type, then restores saved widths, sorts, summaries and group-by columns from Columns and
' Groups. UpdateGridForPrimarySubEntities binds activity or opportunity lists, and both
' SetGridFilters overloads apply column filters parsed from XML. Grid events write resizes, moves
' and group-by choices back into Columns and into the group lists of Relationship or CustomTable.
' The grid must already be bound, so that Bands(0) exists, before the column and filter methods
' run.
Imports Act.Shared
Imports Act
Imports Act.Framework
Imports Act.Framework.Activities
Imports Act.Framework.Opportunities
Imports Act.Framework.ComponentModel
Imports Act.Shared.ComponentModel
Imports Act.Shared.Collections
Imports Act.Framework.ComponentModel.Core
Imports Act.UI
Imports Act.UI.Core
Imports Act.UI.Forms.Views
Imports ActForms = Act.UI.Forms
Imports System.IO
Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml
Imports WelvoVia
Imports QWhale
Imports QWhale.Editor
Imports QWhale.Syntax
Imports QWhale.Common
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.FormattedLinkLabel


Partial Public Class CSEDataGrid
	Inherits System.Windows.Forms.UserControl
#Region "Member Variables"
#End Region

	''' <summary>
	''' Works in two passes over the bound columns. The first pass sets each column's style and
	''' format from its field type and copies the matching saved GridColumn's width, sort and
	''' summaries. The second pass applies the saved Groups as group-by columns.
	''' </summary>
	Private Sub CreateColumnsInGrid(ByVal Columns As List(Of GridColumn))
		' If the grid has no layout or bands yet, the method does nothing.
		If Not Datagrid Is Nothing AndAlso _
		   Not Datagrid.DisplayLayout Is Nothing AndAlso _
		   Datagrid.DisplayLayout.Bands.Count > 0 AndAlso _
		   Not Datagrid.DisplayLayout.Bands(0).Columns Is Nothing Then
			Dim gridcolumn As UltraGridColumn

			For Each gridcolumn In Datagrid.DisplayLayout.Bands(0).Columns
				' Each bound column's descriptor is expected to be an Act Field, because the
				' style, format and editor choices below all read from it.
				Dim c As Field = gridcolumn.PropertyDescriptor
				' Left alignment is the default here; the numeric and currency cases below switch
				' both header and cells to right alignment.
				gridcolumn.Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Left
				Select Case c.ACTFieldType
					Case MetaDataManager.FieldDataTypes.Character
						gridcolumn.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.TextBox
					Case MetaDataManager.FieldDataTypes.DateTime
						gridcolumn.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DateTime
					Case MetaDataManager.FieldDataTypes.YesNo
						gridcolumn.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox
					Case MetaDataManager.FieldDataTypes.Number
						gridcolumn.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Integer
						gridcolumn.Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Right
						gridcolumn.Format = "#,##0"
						gridcolumn.CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
					Case MetaDataManager.FieldDataTypes.Decimal
						gridcolumn.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Double
						' "#,##0." is six characters long, so padding to 6 + PrecisionRight
						' appends one zero per decimal place; PrecisionRight = 2 gives "#,##0.00",
						' and PrecisionRight = 0 leaves "#,##0." unchanged.
						gridcolumn.Format = "#,##0.".PadRight(6 + c.PrecisionRight, "0"c)
						gridcolumn.CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
						gridcolumn.Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Right
					Case MetaDataManager.FieldDataTypes.Currency
						gridcolumn.Format = GetCurrencyFormat(c)
						gridcolumn.CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
						gridcolumn.Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Right
					Case MetaDataManager.FieldDataTypes.Memo
						gridcolumn.CellMultiLine = Infragistics.Win.DefaultableBoolean.True
					Case MetaDataManager.FieldDataTypes.Memo
						gridcolumn.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.HTMLUIElement
					Case Else
						' Fields that refer to other records get a read-only formatted link
						' editor, so their values display as clickable links and not as editable
						' text.
						If c.IsActivityField _
						OrElse c.IsFieldType("Opportunity") _
						OrElse c.IsLookupField _
						OrElse c.IsContactField _
						OrElse c.IsCompanyField _
						OrElse c.IsGroupField _
						OrElse c.IsOpportunityField Then

							' Each qualifying column gets its own editor instance, and link clicks
							' from every one of them go to the same handler.
							gridcolumn.EditorControl = GetNewLinkLabel()
							AddHandler CType(gridcolumn.EditorControl, UltraFormattedTextEditor).LinkClicked, AddressOf UltraFormattedTextEditor1_LinkClicked
							' ActivateOnly still lets a cell become active, so its links can be
							' clicked, while blocking edits; ReadOnly on the editor enforces the
							' same rule.
							gridcolumn.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly
							CType(gridcolumn.EditorControl, UltraFormattedTextEditor).ReadOnly = True
						End If
				End Select

				For Each column As GridColumn In Columns
					' Saved columns are matched by object identity with the descriptor, not by
					' name, so a Field instance obtained elsewhere will not match.
					If column.Field Is gridcolumn.PropertyDescriptor Then
						gridcolumn.Width = column.Width
						If column.SortType = GridColumn.SortIndicator.Ascending OrElse _
						   column.SortType = GridColumn.SortIndicator.Descending Then
							' The second argument of SortedColumns.Add means descending and the
							' third means group-by, so this restores a plain sort without
							' grouping.
							gridcolumn.Band.SortedColumns.Add(gridcolumn, IIf(column.SortType = GridColumn.SortIndicator.Descending, True, False), False)
						End If

						' SummaryType holds Infragistics SummaryType names joined by "|", in the
						' form GetSummaryType produces. For example, "Sum|Average" adds two
						' summaries keyed by column key plus name, and "-1" entries are skipped.
						If column.SummaryType <> "" AndAlso _
						   column.SummaryType <> "None" Then
							Dim summaryTypes() As String = column.SummaryType.Split("|"c)
							' The Try surrounds the whole loop, so a name that Enum.Parse rejects,
							' or a key that already exists, stops the remaining summaries for this
							' column and is logged as a warning.
							Try
								For Each SummaryType As String In summaryTypes
									If SummaryType <> "-1" Then
										Dim s As SummarySettings = Datagrid.DisplayLayout.Bands(0).Summaries.Add(gridcolumn.Key & SummaryType, [Enum].Parse(GetType(Infragistics.Win.UltraWinGrid.SummaryType), SummaryType), gridcolumn)
										If column.Field.ACTFieldType = MetaDataManager.FieldDataTypes.Decimal Then
											' Decimal summaries always show two decimals, whatever
											' the field's PrecisionRight; for a Sum this reads
											' like "Sum = 1,234.50". Field types not listed keep
											' the grid's default summary format.
											s.DisplayFormat = SummaryType & " = {0:#,##0.00}"
										ElseIf column.Field.ACTFieldType = MetaDataManager.FieldDataTypes.Number Then
											s.DisplayFormat = SummaryType & " = {0:#,##0}"
										ElseIf column.Field.ACTFieldType = MetaDataManager.FieldDataTypes.Currency Then
											s.DisplayFormat = SummaryType & " = {0:" & GetCurrencyFormat(column.Field) & "}"
										End If
									End If

								Next
							Catch ex As Exception
								Log.WriteToLog("", ex, Log.DiagnosticLevel.WarningLog)
							End Try
						End If
					End If

				Next

			Next

			' Saved groups are matched by DisplayName, unlike the identity match above. Any saved
			' group at all switches the band to OutlookGroupBy and checks btnGroup.
			For Each gcGroup As GridColumn In Groups
				Datagrid.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy
				btnGroup.Checked = True
				For Each gridcolumn In Datagrid.DisplayLayout.Bands(0).Columns
					Dim c As Field = gridcolumn.PropertyDescriptor
					If gcGroup.Field.DisplayName = c.DisplayName Then
						' Passing True as the group-by argument makes the column an ascending
						' group-by column.
						gridcolumn.Band.SortedColumns.Add(gridcolumn.Key, False, True)
					End If
				Next
			Next
		End If
	End Sub

	''' <summary>
	''' Builds a numeric format string with the currency symbol placed according to the current
	''' culture's CurrencyPositivePattern. With symbol "$" and PrecisionRight 2, pattern 0 gives
	''' "$#,##0.00", 1 gives "#,##0.00$", 2 gives "$ #,##0.00" and 3 gives "#,##0.00 $".
	''' </summary>
	Private Function GetCurrencyFormat(ByVal Field As Field) As String
		Dim format As NumberFormatInfo = NumberFormatInfo.CurrentInfo
		If format.CurrencyPositivePattern = 0 Then
			Return format.CurrencySymbol & "#,##0.".PadRight(6 + Field.PrecisionRight, "0"c)
		ElseIf format.CurrencyPositivePattern = 1 Then
			Return "#,##0.".PadRight(6 + Field.PrecisionRight, "0"c) & format.CurrencySymbol
		ElseIf format.CurrencyPositivePattern = 2 Then
			' The leading space makes the template seven characters long, so the pad length starts
			' from 7 in this branch.
			Return format.CurrencySymbol & " #,##0.".PadRight(7 + Field.PrecisionRight, "0"c)
		ElseIf format.CurrencyPositivePattern = 3 Then
			Return "#,##0.".PadRight(6 + Field.PrecisionRight, "0"c) & " " & format.CurrencySymbol
		Else
			' Patterns outside 0 to 3 produce an empty format, which leaves the grid's default
			' formatting in place.
			Return ""
		End If
	End Function

	''' <summary>
	''' Creates the link editor used for reference columns. It is kept invisible because the grid
	''' uses it only as a column editor, and TreatValueAs.FormattedText makes link markup in cell
	''' values render as links.
	''' </summary>
	Private Function GetNewLinkLabel() As ColumnLinkLabel
		Dim lnk As New ColumnLinkLabel
		lnk.ScrollBarDisplayStyle = Infragistics.Win.UltraWinScrollBar.ScrollBarDisplayStyle.Never
		lnk.Size = New System.Drawing.Size(130, 23)
		lnk.TreatValueAs = Infragistics.Win.FormattedLinkLabel.TreatValueAs.FormattedText
		lnk.Visible = False
		Return lnk
	End Function

	''' <summary>
	''' Rebinds the grid to the current user's open activities or to all opportunities, depending on
	''' ShowType; any other ShowType leaves the grid unchanged.
	''' </summary>
	Private Sub UpdateGridForPrimarySubEntities()
		Dim list As IBindingList = Nothing
		Dim columns As List(Of GridColumn) = Nothing

		Dim metas As New ArrayList
		Select Case Me.ShowType
			Case ShowTypes.PrimaryEntityActivities
				Dim sortDescriptorStartTime As ActivityFieldDescriptor = Me.MetadataManager.ActFwk.Activities.GetFieldDescriptor("StartTime")
				Dim clearFlag As ActivityFieldDescriptor = Me.MetadataManager.ActFwk.Activities.GetFieldDescriptor("IsCleared")
				' Loads uncleared task-list activities starting between 720 days before and 720
				' days after now, newest start time first. The IsCleared comparison is given the
				' string "False".
				Dim activityList As ActivityList = Me.MetadataManager.ActFwk.Activities.GetTaskListItems(New ActivitySortCriteria(sortDescriptorStartTime, ListSortDirection.Descending), New IActivityFilterCriteria() {New ActivityComparisonFilterCriteria(clearFlag, ComparisonFilterCriteria.Operation.Equals, "False")}, Now.AddDays(-720), Now.AddDays(720), FirstInstanceRestriction.AllFirstInstanceActivities, False)
				' Only the descriptors added here are exposed by the list, so these six fields
				' become the grid's activity columns.
				activityList.FieldDescriptorCollection.Add(Me.MetadataManager.ActFwk.Activities.GetFieldDescriptor("Type"))
				activityList.FieldDescriptorCollection.Add(Me.MetadataManager.ActFwk.Activities.GetFieldDescriptor("StartTime"))
				activityList.FieldDescriptorCollection.Add(Me.MetadataManager.ActFwk.Activities.GetFieldDescriptor("ScheduledWith"))
				activityList.FieldDescriptorCollection.Add(Me.MetadataManager.ActFwk.Activities.GetFieldDescriptor("ScheduledFor"))
				activityList.FieldDescriptorCollection.Add(Me.MetadataManager.ActFwk.Activities.GetFieldDescriptor("Regarding"))
				activityList.FieldDescriptorCollection.Add(Me.MetadataManager.ActFwk.Activities.GetFieldDescriptor("Details"))

				' Clearing DataSource before assigning the new list makes the grid drop the
				' previous binding and build its bands from the new one.
				Datagrid.DataSource = Nothing
				Datagrid.DataSource = activityList
			Case CSEDataGrid.ShowTypes.PrimaryEntityOpportunities
				Dim sortDescriptorOpenDate As OpportunityFieldDescriptor = Me.MetadataManager.ActFwk.Opportunities.GetFieldDescriptor("OpenDate")
				' Opportunities are sorted by open date, newest first, and expose only the four
				' descriptors added below.
				Dim opptylist As OpportunityList = Me.MetadataManager.ActFwk.Opportunities.GetOpportunities(New SortCriteria() {New SortCriteria(sortDescriptorOpenDate, ListSortDirection.Descending)})
				opptylist.OpportunityFieldDescriptors.Add(Me.MetadataManager.ActFwk.Opportunities.GetFieldDescriptor("OpenDate"))
				opptylist.OpportunityFieldDescriptors.Add(Me.MetadataManager.ActFwk.Opportunities.GetFieldDescriptor("Name"))
				opptylist.OpportunityFieldDescriptors.Add(Me.MetadataManager.ActFwk.Opportunities.GetFieldDescriptor("Contact"))
				opptylist.OpportunityFieldDescriptors.Add(Me.MetadataManager.ActFwk.Opportunities.GetFieldDescriptor("Company"))
				Datagrid.DataSource = Nothing
				Datagrid.DataSource = opptylist
		End Select

	End Sub

	''' <summary>
	''' Applies the saved filter XML from Relationship, or else from CustomTable. The XML holds a
	''' GridFilter element containing ColumnFilter elements, with attributes Column and
	''' LogicalOperator, and each of these holds FilterCondition elements, with attributes
	''' CompareValue and ComparisonOperator.
	''' </summary>
	Private Sub SetGridFilters()
		' Returns early when neither source has a non-empty GridFilter, so the reader below always
		' gets a string.
		If Not (Me.Relationship IsNot Nothing AndAlso (Me.Relationship.GridFilter <> "")) AndAlso _
		   Not (Me.CustomTable IsNot Nothing AndAlso (Me.CustomTable.GridFilter <> "")) Then Return

		Dim settings As New XmlReaderSettings()

		Dim reader As XmlReader
		' When a relationship has a filter, it is read in preference to the custom table's.
		If Not Me.Relationship Is Nothing AndAlso Me.Relationship.GridFilter <> "" Then
			reader = XmlReader.Create(New StringReader(Me.Relationship.GridFilter), settings)
		Else
			reader = XmlReader.Create(New StringReader(Me.CustomTable.GridFilter), settings)
		End If

		Dim colName As String
		Dim gridColumn As UltraGridColumn
		Dim logicalOp As FilterLogicalOperator
		Dim colFilter As ColumnFilter
		Dim strCompareValue As String
		Dim compareOp As FilterComparisionOperator
		Dim filterCondition As FilterCondition
		' Each loop ends at its closing element or when Read reaches the end of input (NodeType
		' None). Malformed XML raises an XmlException, which nothing here catches.
		Do
			reader.Read()
			If reader.NodeType = XmlNodeType.Element Then
				Select Case reader.LocalName
					Case "GridFilter"
						Do
							reader.Read()
							If reader.NodeType = XmlNodeType.Element AndAlso reader.LocalName = "ColumnFilter" Then
								colName = reader.GetAttribute("Column")
								gridColumn = Nothing
								' CType converts the attribute text as a number, so operator
								' attributes must hold the enum's numeric value and not its name.
								logicalOp = CType(reader.GetAttribute("LogicalOperator"), FilterLogicalOperator)
								' Columns are found by header caption; if several captions match,
								' the last one wins, and a filter naming an unknown column is
								' skipped along with its conditions.
								For Each col As UltraGridColumn In Me.Datagrid.DisplayLayout.Bands(0).Columns
									If colName = col.Header.Caption Then gridColumn = col
								Next
								If Not gridColumn Is Nothing Then
									' ColumnFilters returns the column's existing filter, so new
									' conditions are appended to any already present and nothing
									' is cleared first.
									colFilter = Me.Datagrid.DisplayLayout.Bands(0).ColumnFilters(gridColumn)
									colFilter.LogicalOperator = logicalOp
									Do
										reader.Read()
										If reader.NodeType = XmlNodeType.Element AndAlso reader.LocalName = "FilterCondition" Then
											'Create new filtercondition and add it to the column filter.
											strCompareValue = reader.GetAttribute("CompareValue")
											compareOp = CType(reader.GetAttribute("ComparisonOperator"), FilterComparisionOperator)
											filterCondition = New FilterCondition(compareOp, strCompareValue)
											colFilter.FilterConditions.Add(filterCondition)
										End If
									Loop Until reader.NodeType = XmlNodeType.EndElement AndAlso reader.LocalName = "ColumnFilter" OrElse reader.NodeType = XmlNodeType.None
								End If
							End If
						Loop Until reader.NodeType = XmlNodeType.EndElement AndAlso reader.LocalName = "GridFilter" OrElse reader.NodeType = XmlNodeType.None
				End Select
			End If
		Loop Until reader.NodeType = XmlNodeType.None
	End Sub

	''' <summary>
	''' Parses filter XML passed in by the caller, using the same layout and matching rules as the
	''' parameterless overload but without its empty-source check.
	''' </summary>
	Private Sub SetGridFilters(ByVal XMLString As String)
		Dim settings As New XmlReaderSettings()
		Dim reader As XmlReader = XmlReader.Create(New StringReader(XMLString), settings)
		Dim strColName As String
		Dim gridColumn As UltraGridColumn
		Dim logicalOp As FilterLogicalOperator
		Dim colFilter As ColumnFilter
		Dim strCompareValue As String
		Dim compareOp As FilterComparisionOperator
		Dim filterCondition As FilterCondition
		Do
			reader.Read()
			If reader.NodeType = XmlNodeType.Element Then
				Select Case reader.LocalName
					Case "GridFilter"
						Do
							reader.Read()
							If reader.NodeType = XmlNodeType.Element AndAlso reader.LocalName = "ColumnFilter" Then
								strColName = reader.GetAttribute("Column")
								gridColumn = Nothing
								logicalOp = CType(reader.GetAttribute("LogicalOperator"), FilterLogicalOperator)
								For Each col As UltraGridColumn In Me.Datagrid.DisplayLayout.Bands(0).Columns
									If strColName = col.Header.Caption Then gridColumn = col
								Next
								If Not gridColumn Is Nothing Then
									colFilter = Me.Datagrid.DisplayLayout.Bands(0).ColumnFilters(gridColumn)
									colFilter.LogicalOperator = logicalOp
									Do
										reader.Read()
										If reader.NodeType = XmlNodeType.Element AndAlso reader.LocalName = "FilterCondition" Then
											'Create new filtercondition and add it to the column filter.
											strCompareValue = reader.GetAttribute("CompareValue")
											compareOp = CType(reader.GetAttribute("ComparisonOperator"), FilterComparisionOperator)
											filterCondition = New FilterCondition(compareOp, strCompareValue)
											colFilter.FilterConditions.Add(filterCondition)
										End If
									Loop Until reader.NodeType = XmlNodeType.EndElement AndAlso reader.LocalName = "ColumnFilter" OrElse reader.NodeType = XmlNodeType.None
								End If
							End If
						Loop Until reader.NodeType = XmlNodeType.EndElement AndAlso reader.LocalName = "GridFilter" OrElse reader.NodeType = XmlNodeType.None
				End Select
			End If
		Loop Until reader.NodeType = XmlNodeType.None
	End Sub

	''' <summary>
	''' Writes user layout changes back into Columns, which CreateColumnsInGrid later reads. A
	''' resize copies the new width to the matching saved column; a move reorders the saved list to
	''' match the grid. Only the first header in the event is considered.
	''' </summary>
	Private Sub DataGrid_AfterColPosChanged(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.AfterColPosChangedEventArgs) Handles _DataGrid.AfterColPosChanged
		Select Case e.PosChanged
			Case Infragistics.Win.UltraWinGrid.PosChanged.Sized
				If Not Columns Is Nothing Then
					For Each col As GridColumn In Columns
						If col.Field Is e.ColumnHeaders(0).Column.PropertyDescriptor Then col.Width = e.ColumnHeaders(0).Column.Width
					Next
				End If
			Case Infragistics.Win.UltraWinGrid.PosChanged.Moved
				If Not Columns Is Nothing Then
					Dim copy As GridColumn = Nothing
					For Each col As GridColumn In Columns
						If col.Field Is e.ColumnHeaders(0).Column.PropertyDescriptor Then
							copy = col
							Exit For
						End If
					Next
					' Removing the entry and inserting it at the header's VisiblePosition keeps
					' list order equal to visible order; for example, moving the first of four
					' columns to position 2 removes it and reinserts it at index 2.
					If Not copy Is Nothing Then
						Columns.Remove(copy)
						Columns.Insert(e.ColumnHeaders(0).VisiblePosition, copy)
					End If
				End If
		End Select
	End Sub

	''' <summary>
	''' Rebuilds the saved group list for the current ShowType from the grid's group-by columns.
	''' Clearing the list first means columns the user has ungrouped are dropped and not kept.
	''' </summary>
	Private Sub DataGrid_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles _DataGrid.LostFocus
		If Me.ShowType = ShowTypes.ChildRecords Then
			Me.Relationship.ChildGridGroups.Clear()
		ElseIf Me.ShowType = ShowTypes.ParentRecords Then
			Me.Relationship.ParentGridGroups.Clear()
		ElseIf Me.ShowType = ShowTypes.CustomTable OrElse Me.ShowType = ShowTypes.ResultSet Then
			If Not Me.CustomTable Is Nothing Then
				Me.CustomTable.GridGroups.Clear()
			End If
		End If
		' SortedColumns holds both plain sorts and group-by columns; only the group-by ones are
		' stored, each with its width, sort indicator and summary string.
		For Each ugc As Infragistics.Win.UltraWinGrid.UltraGridColumn In Me.Datagrid.DisplayLayout.Bands(0).SortedColumns
			If ugc.IsGroupByColumn Then
				If Me.ShowType = ShowTypes.ChildRecords Then
					Dim copy As New GridColumn(CType(ugc.PropertyDescriptor, Field), ugc.Width, ugc.SortIndicator, GetSummaryType(ugc))
					Me.Relationship.ChildGridGroups.Add(copy)
				ElseIf Me.ShowType = ShowTypes.ParentRecords Then
					Dim copy As New GridColumn(CType(ugc.PropertyDescriptor, Field), ugc.Width, ugc.SortIndicator, GetSummaryType(ugc))
					Me.Relationship.ParentGridGroups.Add(copy)
				ElseIf Me.ShowType = ShowTypes.CustomTable OrElse Me.ShowType = ShowTypes.ResultSet Then
					Dim copy As New GridColumn(CType(ugc.PropertyDescriptor, Field), ugc.Width, ugc.SortIndicator, GetSummaryType(ugc))
					If Not Me.CustomTable Is Nothing Then
						Me.CustomTable.GridGroups.Add(copy)
					End If
				End If
			End If
		Next
	End Sub

	''' <summary>
	''' Produces the "|"-joined summary string that CreateColumnsInGrid parses, for example
	''' "Sum|Average". A column with no summaries yields "None", which that method skips.
	''' </summary>
	Private Function GetSummaryType(ByVal ugc As Infragistics.Win.UltraWinGrid.UltraGridColumn) As String
		Dim r As String = ""
		For Each summary As SummarySettings In Me.Datagrid.DisplayLayout.Bands(0).Summaries
			If summary.SourceColumn.Key = ugc.Key Then
				r &= summary.SummaryType.ToString & "|"
			End If
		Next
		If r = "" Then
			r = "None"
		Else
			' Removes the trailing separator left by the loop, so "Sum|Average|" becomes
			' "Sum|Average".
			r = r.Substring(0, r.Length - 1)
		End If
		Return r
	End Function

End Class
