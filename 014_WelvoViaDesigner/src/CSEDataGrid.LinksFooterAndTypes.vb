' Provides the grid control's link handling, record footer and supporting types. When a linked
' cell is clicked, the cell's field kind picks a branch, and that branch opens the matching
' activity, opportunity, contact, company, group or lookup record through the Act UI managers.
' SetFooterText builds the record count from the grid's first band. Writing that text also drives
' lblFooterText_TextChanged, which shows or hides the footer panel. Clearing filters with the
' picture button re-runs the grid's filter-changed handler. CtrlActivator turns clicks on one
' control into clicks on a child control, based on the last mouse position.
Imports System.Data
Imports System.Collections.Generic
Imports System.ComponentModel

Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinGrid.ExcelExport
Imports Infragistics.Win.FormattedLinkLabel
Imports Infragistics.Win

Imports Act.Framework.CustomEntities

Imports Act.Framework.Contacts
Imports Act.Framework.Companies
Imports Act.Framework.Groups
Imports Act.Framework.Activities
Imports Act.Framework.Opportunities
Imports Act.Framework.Library

Imports Act.Framework.ComponentModel.Core

Imports Act.Shared
Imports Act.Shared.Collections
Imports Act.Shared.ComponentModel
Imports Act.Shared.Windows.Forms

Imports Act.UI.Contacts.Views

Imports Act.UI.Core
Imports Act.UI.Core.Framework.Contacts
Imports Act.UI.Core.Framework.Core
Imports Act.UI.Core.Framework.Groups
Imports Act.UI.Core.Framework.Companies
Imports Act.UI.Core.Framework.CustomEntities
Imports Act.UI.Core.Framework.Activities
Imports Act.UI.Core.Framework.Opportunities


Partial Public Class CSEDataGrid
	Inherits System.Windows.Forms.UserControl

#Region " Variables "
#End Region

#Region " Custom events "
	''' <summary>
	''' Signatures for the grid's custom events; SubEntityFormClosed is raised with
	''' SubEntityFormClosedEventArgs in SubEntityForm_Closed.
	''' </summary>
	Public Delegate Sub SubEntityFormClosedEventHandler(ByVal sender As Object, ByVal e As SubEntityFormClosedEventArgs)
	Public Delegate Sub BeforeGridUpdateEventHandler(ByVal sender As Object, ByVal e As BeforeGridUpdateEventArgs)
	Public Delegate Sub CellDoubleClickEventHandler(ByVal sender As Object, ByVal e As CellDoubleClickEventArgs)
#End Region


#Region " Form Events "
	''' <summary>
	''' e.Context is taken to be the clicked UltraGridCell, and its row's ListObject must be a
	''' CustomSubEntity. The column's descriptor must be a Field, whose value is read as a string,
	''' either GUID text or a key passed to the field's indexer. The branches are tested in order,
	''' so a field that is both an activity field and another kind always takes the activity path.
	''' </summary>
	Private Sub UltraFormattedTextEditor1_LinkClicked(ByVal sender As Object, ByVal e As Infragistics.Win.FormattedLinkLabel.LinkClickedEventArgs) Handles UltraFormattedTextEditor1.LinkClicked
		Dim cell As UltraGridCell = e.Context
		Dim SubEntity As CustomSubEntity = cell.Row.ListObject
		Dim oField As Field = DirectCast(cell.Column.PropertyDescriptor, Field)
		Dim fieldValue = DirectCast(oField.GetValue(SubEntity), String)
		' fieldValue must hold GUID text here; otherwise New Guid throws a FormatException.
		If oField.IsActivityField Then
			' Only the first returned instance is edited. An empty result leaves the click
			' without effect.
			Dim oActivities As ActivityList = MetadataManager.ActFwk.Activities.GetActivityInstancesByActivityId(New Guid() {New Guid(fieldValue)})
			If oActivities.Count > 0 Then
				Dim oActivity As Activity = oActivities(0)
				MetadataManager.ActUI.UIActivityManager.EditActivity(oActivity)
			End If
		ElseIf oField.IsFieldType("Opportunity") Then
			Dim oOpportunity As Opportunity = DirectCast(oField(fieldValue), Opportunity)
			MetadataManager.ActUI.UIOpportunityManager.ShowOpportunity(oOpportunity)
		ElseIf oField.IsOpportunityField Then
			MetadataManager.ActUI.UIOpportunityManager.ShowOpportunity(DirectCast(oField(fieldValue), Opportunity))
		ElseIf oField.IsFieldType("Contact") OrElse oField.IsContactField Then
			Dim list As ContactList
			If oField.IsContactField Then
				list = SubEntity.GetContacts(Nothing)
			Else
				list = MetadataManager.ActFwk.Contacts.GetContactAsContactList(DirectCast(oField(fieldValue), Contact))
			End If

			If Not list Is Nothing AndAlso list.Count > 0 Then
				If Not MetadataManager.ActUI Is Nothing Then
					MetadataManager.ActUI.UIContactManager.ShowContact(list(0))
					MetadataManager.ActUI.UIContactManager.ShowDetailView()
				End If
			End If
		ElseIf oField.IsFieldType("Company") OrElse oField.IsCompanyField Then
			Dim list As CompanyList
			If oField.IsCompanyField Then
				list = SubEntity.GetCompanies(Nothing)
			Else
				list = MetadataManager.ActFwk.Companies.GetCompanyAsCompanyList(DirectCast(oField(fieldValue), Company))
			End If

			If Not list Is Nothing AndAlso list.Count > 0 Then
				If Not MetadataManager.ActUI Is Nothing Then
					MetadataManager.ActUI.UICompanyManager.ShowCompany(list(0))
					MetadataManager.ActUI.UICompanyManager.ShowDetailView()
				End If
			End If
		ElseIf oField.IsFieldType("Group") OrElse oField.IsGroupField Then
			Dim list As GroupList
			If oField.IsGroupField Then
				list = SubEntity.GetGroups(Nothing)
			Else
				list = MetadataManager.ActFwk.Groups.GetGroupAsGroupList(DirectCast(oField(fieldValue), Group))
			End If

			If Not list Is Nothing AndAlso list.Count > 0 Then
				If Not MetadataManager.ActUI Is Nothing Then
					MetadataManager.ActUI.UIGroupManager.ShowGroup(list(0))
					MetadataManager.ActUI.UIGroupManager.ShowDetailView()
				End If
			End If
		ElseIf oField.IsLookupField Then
			Dim ct As CustomTable = DirectCast(oField.Relationship.ParentTable, CustomTable)
			Dim oList As CustomEntityList(Of CustomSubEntity) = ct.Manager.GetCustomEntitiesByID(Nothing, New Guid() {New Guid(fieldValue)})
			If oList.Count > 0 Then
				Dim Frm As SubEntityForm = ct.Screens(0).EntityForm
				Frm.Title = ct.Screens(0).Name
				Frm.SubEntityList = oList
				Frm.SubEntity = oList(0)
				Frm.Show()
			End If
		End If

	End Sub
#End Region

	''' <summary>
	''' Raises SubEntityFormClosed with DialogResult as text, for example "OK". It then detaches
	''' itself, refreshes the grid and disposes the form last, so the event's handlers can still
	''' read the form.
	''' </summary>
	Private Sub SubEntityForm_Closed(ByVal sender As Object, ByVal e As EventArgs)
		Dim p_Frm As SubEntityForm = DirectCast(sender, SubEntityForm)
		RaiseEvent SubEntityFormClosed(p_Frm, New SubEntityFormClosedEventArgs(p_Frm.DialogResult.ToString))
		RemoveHandler p_Frm.Closed, AddressOf SubEntityForm_Closed
		Me.UpdateGrid()
		p_Frm.Dispose()
	End Sub

	''' <summary>
	''' An empty footer text hides the whole footer panel, so SetFooterText hides the footer by
	''' setting "".
	''' </summary>
	Private Sub lblFooterText_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lblFooterText.TextChanged
		If Me.lblFooterText.Text = "" Then
			pnlFooter.Visible = False
		Else
			pnlFooter.Visible = True
		End If
	End Sub

	''' <summary>
	''' Shows the total row count and, when any first-band column filter has conditions, the visible
	''' count. For example, 5 rows with 2 left after filtering give "5 Records, 2 Records Showing",
	''' and 1 unfiltered row gives "1 Record". Any exception leaves the footer unchanged.
	''' </summary>
	Private Sub SetFooterText()
		Try
			If Not Me.Datagrid Is Nothing AndAlso Not Me.Datagrid.Rows Is Nothing Then
				Dim VisibleRowCount As Integer
				Dim TotalRowsCount As Integer = Me.Datagrid.Rows.Count
				VisibleRowCount = Me.Datagrid.Rows.VisibleRowCount
				Dim recordString As String

				If TotalRowsCount = 1 Then
					recordString = "Record"
				Else
					recordString = "Records"
				End If

				Dim footerText As New Text.StringBuilder
				footerText.Append(String.Format("{0} {1}", TotalRowsCount, recordString))

				' The search stops at the first column filter with conditions; the remove-filters
				' picture is visible only in that case.
				Dim blnFilteradd As Boolean = False
				For Each oColFilter As ColumnFilter In Me.Datagrid.DisplayLayout.Bands(0).ColumnFilters
					If oColFilter.FilterConditions.Count > 0 Then
						blnFilteradd = True
						Exit For
					End If
				Next

				If blnFilteradd Then
					picRemoveFilters.Visible = True
					If VisibleRowCount = 1 Then
						recordString = "Record"
					Else
						recordString = "Records"
					End If
					footerText.Append(String.Format(", {0} {1} Showing", VisibleRowCount, recordString))
				Else
					picRemoveFilters.Visible = False
				End If
				Me.lblFooterText.Text = footerText.ToString
			Else
				Me.lblFooterText.Text = ""
			End If
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' After clearing all first-band filters, the filter-changed handler is called directly with
	''' Nothing as its event args, so that handler must accept a null e.
	''' </summary>
	Private Sub picRemoveFilters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picRemoveFilters.Click
		Me.Datagrid.DisplayLayout.Bands(0).ColumnFilters.ClearAllFilters()
		DataGrid_AfterRowFilterChanged(Me.Datagrid, Nothing)
	End Sub

	Public Enum ShowTypes
		ParentRecords
		ChildRecords
		Contacts
		Companies
		Groups
		ResultSet
		CustomTable
		Activities
		Opportunities
		PrimaryEntityActivities
		PrimaryEntityOpportunities
	End Enum
End Class

#Region " ColumnLinkLabel "
''' <summary>
''' Text is passed straight through to the base editor.
''' </summary>
Public Class ColumnLinkLabel
	Inherits UltraFormattedTextEditor
	Public Sub New()
		MyBase.New()
	End Sub
	Public Overrides Property Text() As String
		Get
			Return MyBase.Text
		End Get
		Set(ByVal Value As String)
			MyBase.Text = Value
		End Set
	End Property
End Class
#End Region

''' <summary>
''' Carries the column and row indexes through the base cell args, plus DoNotOpen, which a handler
''' can set.
''' </summary>
Public Class CellDoubleClickEventArgs
	Inherits DataGridViewCellEventArgs
	Sub New(ByVal Col As Integer, ByVal row As Integer)
		MyBase.New(Col, row)
	End Sub
	Public DoNotOpen As Boolean
End Class

Public Class BeforeGridUpdateEventArgs
	Inherits System.EventArgs

	''' <summary>
	''' Reasons has a single member, Delete.
	''' </summary>
	Sub New(ByVal Reason As Reasons)
		Me.Reason = Reason
	End Sub
	Public Reason As Reasons
	Enum Reasons
		[Delete]
	End Enum
End Class

#Region " Subentity form closed event "
Public Class SubEntityFormClosedEventArgs
	Inherits EventArgs

	''' <summary>
	''' CloseReason holds the closed form's DialogResult as text.
	''' </summary>
	Sub New(ByVal CloseReason As String)
		Me.CloseReason = CloseReason
	End Sub

	Public CloseReason As String
End Class
#End Region

#Region " Control Activator "
''' <summary>
''' Subscribes to Click and MouseMove of CallingCtrl and keeps the last mouse position. Click is
''' raised, with Ctrl as sender, only when that position lies within Ctrl's Bounds. Bounds are in
''' Ctrl's parent coordinates while the position is in CallingCtrl's client coordinates, so they
''' line up when CallingCtrl is Ctrl's parent. Dispose detaches both handlers.
''' </summary>
Public Class CtrlActivator
	Implements IDisposable

#Region " Object tracking "
	Private p_CallingCtrl As Control
	Private p_Ctrl As Control
	Private p_MousePos As Point
#End Region

	Private p_Disposed As Boolean
	Public Event Click(ByVal sender As Object, ByVal e As EventArgs)
	Public Event MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)

	Public Sub New(ByVal CallingCtrl As Control, ByVal Ctrl As Control)
		p_CallingCtrl = CallingCtrl
		p_Ctrl = Ctrl
		AddHandler p_CallingCtrl.Click, AddressOf p_CallingCtrl_Click
		AddHandler p_CallingCtrl.MouseMove, AddressOf p_CallingCtrl_MouseMove
	End Sub

#Region " Dispose "
	Public Overloads Sub Dispose() Implements IDisposable.Dispose
		Me.Dispose(True)
		System.GC.SuppressFinalize(Me)
	End Sub

	Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
		If Not Me.p_Disposed Then
			If disposing Then
				RemoveHandler p_CallingCtrl.Click, AddressOf p_CallingCtrl_Click
				RemoveHandler p_CallingCtrl.MouseMove, AddressOf p_CallingCtrl_MouseMove
				p_Ctrl = Nothing
				p_CallingCtrl = Nothing
			End If
			Me.p_Disposed = True
		End If
	End Sub
#End Region

	''' <summary>
	''' Before any mouse move p_MousePos is (0,0), so a click then counts only if Ctrl's bounds
	''' contain the origin.
	''' </summary>
	Private Sub p_CallingCtrl_Click(ByVal sender As Object, ByVal e As EventArgs)

		If p_Ctrl.Bounds.Contains(p_MousePos) Then
			RaiseEvent Click(p_Ctrl, e)
		End If

	End Sub
	Private Sub p_CallingCtrl_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
		p_MousePos.X = e.X
		p_MousePos.Y = e.Y
		RaiseEvent MouseMove(p_Ctrl, e)
	End Sub

End Class
#End Region
