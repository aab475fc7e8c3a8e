' Declares the state of a Windows Forms user control built around an Infragistics UltraGrid. The
' state covers the Act framework metadata manager, relationship, parent and child records, custom
' entity list and table it works against, plus a current filter string and column and grouping
' lists. It also holds the toolbar, context menu, footer and status controls placed around the
' grid. Three public events let a hosting form react to a cell double-click, to a grid update
' before it happens, and to a sub-entity form closing. The Imports supply XmlIgnore and the Act
' mutable and custom entity types the fields use.
Imports System.Xml.Serialization
Imports Act.Framework.MutableEntities
Imports Act.Framework.CustomEntities


Partial Public Class CSEDataGrid
	Inherits System.Windows.Forms.UserControl

#Region " Private Variables "

	Private _MetadataManager As MetaDataManager
	Private _Relationship As Relationship
	Private _ParentRecord As MutableEntity
	Private _ChildRecord As MutableEntity
	''' <summary>
	''' Typed to CustomSubEntity, so this list accepts only sub-entity records.
	''' </summary>
	Private _CustomEntityList As CustomEntityList(Of CustomSubEntity)
	Private _CustomTable As CustomTable

	''' <summary>
	''' Holds the filter as text; until assigned it is Nothing, not an empty string.
	''' </summary>
	Private _CurrentFilter As String

	Private Columns As List(Of GridColumn)
	Private Groups As List(Of GridColumn)

	Private _ShowType As ShowTypes

#End Region

	''' <summary>
	''' These events use named delegate types rather than an inline signature, so each handler must
	''' match CellDoubleClickEventHandler, BeforeGridUpdateEventHandler or
	''' SubEntityFormClosedEventHandler.
	''' </summary>
	Public Event CellDoubleClick As CellDoubleClickEventHandler
	Public Event BeforeGridUpdate As BeforeGridUpdateEventHandler
	Public Event SubEntityFormClosed As SubEntityFormClosedEventHandler

	''' <summary>
	''' WithEvents lets methods in the partial class attach to these controls' events through
	''' Handles clauses. Assigning a new instance to such a field moves those handlers to the new
	''' object.
	''' </summary>
	Friend WithEvents mnuGridRightClick As System.Windows.Forms.ContextMenuStrip
	Private components As System.ComponentModel.IContainer
	Friend WithEvents mnuGoToContact As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mnuGoToCompany As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents UltraGridExcelExporter1 As Infragistics.Win.UltraWinGrid.ExcelExport.UltraGridExcelExporter
	Friend WithEvents mnuGoToGroup As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mnuWrite As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mnuMergeToWord As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents mnuEditTemplate As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mnuNewTemplate As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mnuWriteSeparator As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents BottomToolStripPanel As System.Windows.Forms.ToolStripPanel
	Friend WithEvents TopToolStripPanel As System.Windows.Forms.ToolStripPanel
	Friend WithEvents tsMainToolStrip As System.Windows.Forms.ToolStrip
	Friend WithEvents btnAdd As System.Windows.Forms.ToolStripButton
	Friend WithEvents btnDelete As System.Windows.Forms.ToolStripButton
	''' <summary>
	''' Protected rather than Friend, so classes deriving from this control can reach
	''' btnSelectColumns, btnExportToExcel, btnMergeToWord and btnGroup directly.
	''' </summary>
	Protected WithEvents btnSelectColumns As System.Windows.Forms.ToolStripButton
	Protected WithEvents btnExportToExcel As System.Windows.Forms.ToolStripButton
	Protected WithEvents btnMergeToWord As System.Windows.Forms.ToolStripSplitButton
	Friend WithEvents mnuBtnMergeToWord As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents mnuBtnNewTemplate As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mnuBtnEditTemplate As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents btnShowFilterToolbar As System.Windows.Forms.ToolStripButton
	Friend WithEvents btnRefresh As System.Windows.Forms.ToolStripButton
	Protected WithEvents btnGroup As System.Windows.Forms.ToolStripButton
	Friend WithEvents RightToolStripPanel As System.Windows.Forms.ToolStripPanel
	Friend WithEvents LeftToolStripPanel As System.Windows.Forms.ToolStripPanel
	Friend WithEvents ContentPanel As System.Windows.Forms.ToolStripContentPanel
	Friend WithEvents ToolStripContainer1 As System.Windows.Forms.ToolStripContainer
	Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents mnuReplaceFieldValues As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents btnSendMail As System.Windows.Forms.ToolStripButton
	Friend WithEvents UltraFormattedTextEditor1 As Infragistics.Win.FormattedLinkLabel.UltraFormattedTextEditor
	Friend WithEvents mnuSendEmailMerge As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mnuSendEmailMerge2 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mnuCopy As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents mnuPaste As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents MemoFieldControl1 As MemoFieldControl
	Friend WithEvents pnlFooter As System.Windows.Forms.Panel
	Friend WithEvents lblFooterText As System.Windows.Forms.Label
	Friend WithEvents picRemoveFilters As System.Windows.Forms.PictureBox
	Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	Friend WithEvents MemoFieldControl2 As MemoFieldControl
	Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
	Friend WithEvents lblSearchString As System.Windows.Forms.Label
	Friend WithEvents mnuGoToOpportunity As System.Windows.Forms.ToolStripMenuItem

	''' <summary>
	''' XmlIgnore tells XmlSerializer to skip the grid field whenever the control is serialized.
	''' </summary>
	<XmlIgnore()> _
	Friend WithEvents _DataGrid As Infragistics.Win.UltraWinGrid.UltraGrid
	Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
	Friend WithEvents lblFilter As System.Windows.Forms.ToolStripStatusLabel

End Class
