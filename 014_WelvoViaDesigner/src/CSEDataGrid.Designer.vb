#Region " Imports "
Imports WelvoVia
Imports System.Web
Imports Act.Data
Imports System.Xml.XPath
Imports System.Data.SqlClient
Imports Microsoft.Office

Imports Act.Shared
Imports Act.Platform
Imports Act.Common
Imports Act.Common.Picklists

Imports Act.Common.Collections
Imports System.ComponentModel
Imports Act.Platform.Common
Imports System.Runtime.InteropServices
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.Misc
Imports Infragistics.Win.UltraWinToolbars

Imports Infragistics.Win.UltraWinGrid.ExcelExport
Imports Excel = Microsoft.Office.Interop.Excel
Imports WelvoVia.Designer.My.Resources


#End Region

Partial Class CSEDataGrid
	Inherits System.Windows.Forms.UserControl

	Public Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Dim Appearance4 As Infragistics.Win.Appearance
		Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Appearance4 = New Infragistics.Win.Appearance
		Me.Datagrid = New Infragistics.Win.UltraWinGrid.UltraGrid
		Me.mnuGridRightClick = New System.Windows.Forms.ContextMenuStrip(Me.components)
		Me.mnuGoToContact = New System.Windows.Forms.ToolStripMenuItem
		Me.mnuGoToCompany = New System.Windows.Forms.ToolStripMenuItem
		Me.mnuGoToGroup = New System.Windows.Forms.ToolStripMenuItem
		Me.mnuGoToOpportunity = New System.Windows.Forms.ToolStripMenuItem
		Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator
		Me.mnuCopy = New System.Windows.Forms.ToolStripMenuItem
		Me.mnuPaste = New System.Windows.Forms.ToolStripMenuItem
		Me.mnuWriteSeparator = New System.Windows.Forms.ToolStripSeparator
		Me.mnuWrite = New System.Windows.Forms.ToolStripMenuItem
		Me.mnuMergeToWord = New System.Windows.Forms.ToolStripMenuItem
		Me.mnuSendEmailMerge2 = New System.Windows.Forms.ToolStripMenuItem
		Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
		Me.mnuNewTemplate = New System.Windows.Forms.ToolStripMenuItem
		Me.mnuEditTemplate = New System.Windows.Forms.ToolStripMenuItem
		Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator
		Me.mnuReplaceFieldValues = New System.Windows.Forms.ToolStripMenuItem
		Me.StatusStrip = New System.Windows.Forms.StatusStrip
		Me.lblFilter = New System.Windows.Forms.ToolStripStatusLabel
		Me.UltraGridExcelExporter1 = New Infragistics.Win.UltraWinGrid.ExcelExport.UltraGridExcelExporter(Me.components)
		Me.BottomToolStripPanel = New System.Windows.Forms.ToolStripPanel
		Me.TopToolStripPanel = New System.Windows.Forms.ToolStripPanel
		Me.tsMainToolStrip = New System.Windows.Forms.ToolStrip
		Me.btnAdd = New System.Windows.Forms.ToolStripButton
		Me.btnDelete = New System.Windows.Forms.ToolStripButton
		Me.btnSelectColumns = New System.Windows.Forms.ToolStripButton
		Me.btnExportToExcel = New System.Windows.Forms.ToolStripButton
		Me.btnMergeToWord = New System.Windows.Forms.ToolStripSplitButton
		Me.mnuBtnMergeToWord = New System.Windows.Forms.ToolStripMenuItem
		Me.mnuSendEmailMerge = New System.Windows.Forms.ToolStripMenuItem
		Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator
		Me.mnuBtnNewTemplate = New System.Windows.Forms.ToolStripMenuItem
		Me.mnuBtnEditTemplate = New System.Windows.Forms.ToolStripMenuItem
		Me.btnSendMail = New System.Windows.Forms.ToolStripButton
		Me.btnPrint = New System.Windows.Forms.ToolStripButton
		Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
		Me.btnShowFilterToolbar = New System.Windows.Forms.ToolStripButton
		Me.btnRefresh = New System.Windows.Forms.ToolStripButton
		Me.btnGroup = New System.Windows.Forms.ToolStripButton
		Me.RightToolStripPanel = New System.Windows.Forms.ToolStripPanel
		Me.LeftToolStripPanel = New System.Windows.Forms.ToolStripPanel
		Me.ContentPanel = New System.Windows.Forms.ToolStripContentPanel
		Me.ToolStripContainer1 = New System.Windows.Forms.ToolStripContainer
		Me.UltraFormattedTextEditor1 = New Infragistics.Win.FormattedLinkLabel.UltraFormattedTextEditor
		Me.pnlFooter = New System.Windows.Forms.Panel
		Me.picRemoveFilters = New System.Windows.Forms.PictureBox
		Me.lblFooterText = New System.Windows.Forms.Label
		Me.MemoFieldControl1 = New WelvoVia.Designer.MemoFieldControl
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.MemoFieldControl2 = New WelvoVia.Designer.MemoFieldControl
		Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel
		Me.lblSearchString = New System.Windows.Forms.Label
		CType(Me.Datagrid, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.mnuGridRightClick.SuspendLayout()
		Me.StatusStrip.SuspendLayout()
		Me.tsMainToolStrip.SuspendLayout()
		Me.ToolStripContainer1.SuspendLayout()
		Me.pnlFooter.SuspendLayout()
		CType(Me.picRemoveFilters, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'Datagrid
		'
		Me.Datagrid.ContextMenuStrip = Me.mnuGridRightClick
		Appearance1.BackColor = System.Drawing.SystemColors.Window
		Me.Datagrid.DisplayLayout.Appearance = Appearance1
		Me.Datagrid.DisplayLayout.LoadStyle = Infragistics.Win.UltraWinGrid.LoadStyle.LoadOnDemand
		Me.Datagrid.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No
		Me.Datagrid.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed
		Me.Datagrid.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.[False]
		Me.Datagrid.DisplayLayout.Override.AllowGroupBy = Infragistics.Win.DefaultableBoolean.[True]
		Me.Datagrid.DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.[True]
		Me.Datagrid.DisplayLayout.Override.AllowRowSummaries = Infragistics.Win.UltraWinGrid.AllowRowSummaries.BasedOnDataType
		Me.Datagrid.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.[False]
		Me.Datagrid.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.None
		Me.Datagrid.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.None
		Me.Datagrid.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
		Me.Datagrid.DisplayLayout.Override.GroupBySummaryDisplayStyle = Infragistics.Win.UltraWinGrid.GroupBySummaryDisplayStyle.SummaryCells
		Appearance3.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.Datagrid.DisplayLayout.Override.HeaderAppearance = Appearance3
		Me.Datagrid.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle
		Me.Datagrid.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.Standard
		Me.Datagrid.DisplayLayout.Override.MaxSelectedRows = 0
		Appearance4.BackColor = System.Drawing.SystemColors.Window
		Me.Datagrid.DisplayLayout.Override.RowAppearance = Appearance4
		Me.Datagrid.DisplayLayout.Override.RowSelectorHeaderStyle = Infragistics.Win.UltraWinGrid.RowSelectorHeaderStyle.ColumnChooserButton
		Me.Datagrid.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
		Me.Datagrid.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.AutoFixed
		Me.Datagrid.DisplayLayout.Override.RowSizingAutoMaxLines = 5
		Me.Datagrid.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None
		Me.Datagrid.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None
		Me.Datagrid.DisplayLayout.Override.SelectTypeGroupByRow = Infragistics.Win.UltraWinGrid.SelectType.None
		Me.Datagrid.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Extended
		Me.Datagrid.DisplayLayout.Override.SummaryDisplayArea = CType((Infragistics.Win.UltraWinGrid.SummaryDisplayAreas.BottomFixed Or Infragistics.Win.UltraWinGrid.SummaryDisplayAreas.GroupByRowsFooter), Infragistics.Win.UltraWinGrid.SummaryDisplayAreas)
		Me.Datagrid.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToLastItem
		Me.Datagrid.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
		Me.Datagrid.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand
		Me.Datagrid.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Datagrid.Location = New System.Drawing.Point(0, 25)
		Me.Datagrid.Name = "DataGrid"
		Me.Datagrid.Size = New System.Drawing.Size(495, 189)
		Me.Datagrid.SyncWithCurrencyManager = False
		Me.Datagrid.TabIndex = 1
		'
		'mnuGridRightClick
		'
		Me.mnuGridRightClick.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuGoToContact, Me.mnuGoToCompany, Me.mnuGoToGroup, Me.mnuGoToOpportunity, Me.ToolStripMenuItem4, Me.mnuCopy, Me.mnuPaste, Me.mnuWriteSeparator, Me.mnuWrite, Me.ToolStripMenuItem3, Me.mnuReplaceFieldValues})
		Me.mnuGridRightClick.Name = "mnuGridRightClick"
		Me.mnuGridRightClick.Size = New System.Drawing.Size(181, 198)
		'
		'mnuGoToContact
		'
		Me.mnuGoToContact.Image = My.Resources.Resources.ACTContact
		Me.mnuGoToContact.Name = "mnuGoToContact"
		Me.mnuGoToContact.Size = New System.Drawing.Size(180, 22)
		Me.mnuGoToContact.Text = "Go To &Contact"
		Me.mnuGoToContact.Visible = False
		'
		'mnuGoToCompany
		'
		Me.mnuGoToCompany.Image = My.Resources.Resources.ACTCompany
		Me.mnuGoToCompany.Name = "mnuGoToCompany"
		Me.mnuGoToCompany.Size = New System.Drawing.Size(180, 22)
		Me.mnuGoToCompany.Text = "Go To C&ompany"
		Me.mnuGoToCompany.Visible = False
		'
		'mnuGoToGroup
		'
		Me.mnuGoToGroup.Image = My.Resources.Resources.ACTGroup
		Me.mnuGoToGroup.Name = "mnuGoToGroup"
		Me.mnuGoToGroup.Size = New System.Drawing.Size(180, 22)
		Me.mnuGoToGroup.Text = "Go To &Group"
		Me.mnuGoToGroup.Visible = False
		'
		'mnuGoToOpportunity
		'
		Me.mnuGoToOpportunity.Image = My.Resources.Resources.ACTOpportunity
		Me.mnuGoToOpportunity.Name = "mnuGoToOpportunity"
		Me.mnuGoToOpportunity.Size = New System.Drawing.Size(180, 22)
		Me.mnuGoToOpportunity.Text = "Go To &Opportunity"
		Me.mnuGoToOpportunity.Visible = False
		'
		'ToolStripMenuItem4
		'
		Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
		Me.ToolStripMenuItem4.Size = New System.Drawing.Size(177, 6)
		'
		'mnuCopy
		'
		Me.mnuCopy.Image = My.Resources.Resources.Copy
		Me.mnuCopy.Name = "mnuCopy"
		Me.mnuCopy.Size = New System.Drawing.Size(180, 22)
		Me.mnuCopy.Text = "Copy"
		Me.mnuCopy.ToolTipText = "Copies the currently selected record to the clipboard.  Use Paste to create a co" & _
			"py of this record."
		'
		'mnuPaste
		'
		Me.mnuPaste.Image = My.Resources.Resources.Paste
		Me.mnuPaste.Name = "mnuPaste"
		Me.mnuPaste.Size = New System.Drawing.Size(180, 22)
		Me.mnuPaste.Text = "Paste"
		Me.mnuPaste.ToolTipText = "Pastes a copy of the record that was copied."
		'
		'mnuWriteSeparator
		'
		Me.mnuWriteSeparator.Name = "mnuWriteSeparator"
		Me.mnuWriteSeparator.Size = New System.Drawing.Size(177, 6)
		'
		'mnuWrite
		'
		Me.mnuWrite.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuMergeToWord, Me.mnuSendEmailMerge2, Me.ToolStripMenuItem1, Me.mnuNewTemplate, Me.mnuEditTemplate})
		Me.mnuWrite.Image = My.Resources.Resources.WordExport
		Me.mnuWrite.Name = "mnuWrite"
		Me.mnuWrite.Size = New System.Drawing.Size(180, 22)
		Me.mnuWrite.Text = "&Write"
		'
		'mnuMergeToWord
		'
		Me.mnuMergeToWord.Image = My.Resources.Resources.WordExport
		Me.mnuMergeToWord.Name = "mnuMergeToWord"
		Me.mnuMergeToWord.Size = New System.Drawing.Size(169, 22)
		Me.mnuMergeToWord.Text = "&Merge to Word"
		'
		'mnuSendEmailMerge2
		'
		Me.mnuSendEmailMerge2.Image = My.Resources.Resources.Mail
		Me.mnuSendEmailMerge2.Name = "mnuSendEmailMerge2"
		Me.mnuSendEmailMerge2.Size = New System.Drawing.Size(169, 22)
		Me.mnuSendEmailMerge2.Text = "&Send Email Merge"
		'
		'ToolStripMenuItem1
		'
		Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
		Me.ToolStripMenuItem1.Size = New System.Drawing.Size(166, 6)
		'
		'mnuNewTemplate
		'
		Me.mnuNewTemplate.Image = My.Resources.Resources.WordNew
		Me.mnuNewTemplate.Name = "mnuNewTemplate"
		Me.mnuNewTemplate.Size = New System.Drawing.Size(169, 22)
		Me.mnuNewTemplate.Text = "&New Template"
		'
		'mnuEditTemplate
		'
		Me.mnuEditTemplate.Image = My.Resources.Resources.WordOpen
		Me.mnuEditTemplate.Name = "mnuEditTemplate"
		Me.mnuEditTemplate.Size = New System.Drawing.Size(169, 22)
		Me.mnuEditTemplate.Text = "&Edit Template"
		'
		'ToolStripMenuItem3
		'
		Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
		Me.ToolStripMenuItem3.Size = New System.Drawing.Size(177, 6)
		'
		'mnuReplaceFieldValues
		'
		Me.mnuReplaceFieldValues.Name = "mnuReplaceFieldValues"
		Me.mnuReplaceFieldValues.Size = New System.Drawing.Size(180, 22)
		Me.mnuReplaceFieldValues.Text = "Replace Field Values"
		'
		'StatusStrip
		'
		Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblFilter})
		Me.StatusStrip.Location = New System.Drawing.Point(0, 209)
		Me.StatusStrip.Name = "StatusStrip"
		Me.StatusStrip.Size = New System.Drawing.Size(495, 22)
		Me.StatusStrip.SizingGrip = False
		Me.StatusStrip.TabIndex = 2
		Me.StatusStrip.Text = "StatusStrip1"
		Me.StatusStrip.Visible = False
		'
		'lblFilter
		'
		Me.lblFilter.Name = "lblFilter"
		Me.lblFilter.Size = New System.Drawing.Size(68, 17)
		Me.lblFilter.Text = "Filter: None"
		'
		'BottomToolStripPanel
		'
		Me.BottomToolStripPanel.Location = New System.Drawing.Point(0, 0)
		Me.BottomToolStripPanel.Name = "BottomToolStripPanel"
		Me.BottomToolStripPanel.Orientation = System.Windows.Forms.Orientation.Horizontal
		Me.BottomToolStripPanel.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
		Me.BottomToolStripPanel.Size = New System.Drawing.Size(0, 0)
		'
		'TopToolStripPanel
		'
		Me.TopToolStripPanel.Location = New System.Drawing.Point(0, 0)
		Me.TopToolStripPanel.Name = "TopToolStripPanel"
		Me.TopToolStripPanel.Orientation = System.Windows.Forms.Orientation.Horizontal
		Me.TopToolStripPanel.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
		Me.TopToolStripPanel.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
		Me.TopToolStripPanel.Size = New System.Drawing.Size(0, 0)
		'
		'tsMainToolStrip
		'
		Me.tsMainToolStrip.AutoSize = False
		Me.tsMainToolStrip.BackColor = System.Drawing.SystemColors.Control
		Me.tsMainToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
		Me.tsMainToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnAdd, Me.btnDelete, Me.btnSelectColumns, Me.btnExportToExcel, Me.btnMergeToWord, Me.btnSendMail, Me.btnPrint, Me.ToolStripSeparator1, Me.btnShowFilterToolbar, Me.btnRefresh, Me.btnGroup})
		Me.tsMainToolStrip.Location = New System.Drawing.Point(0, 0)
		Me.tsMainToolStrip.Name = "tsMainToolStrip"
		Me.tsMainToolStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
		Me.tsMainToolStrip.Size = New System.Drawing.Size(495, 25)
		Me.tsMainToolStrip.Stretch = True
		Me.tsMainToolStrip.TabIndex = 0
		'
		'btnAdd
		'
		Me.btnAdd.Image = My.Resources.Resources.Plus
		Me.btnAdd.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.btnAdd.Name = "btnAdd"
		Me.btnAdd.Size = New System.Drawing.Size(49, 22)
		Me.btnAdd.Text = "Add"
		Me.btnAdd.ToolTipText = "Add"
		'
		'btnDelete
		'
		Me.btnDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.btnDelete.Image = My.Resources.Resources.Delete
		Me.btnDelete.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.btnDelete.Name = "btnDelete"
		Me.btnDelete.Size = New System.Drawing.Size(23, 22)
		Me.btnDelete.Text = "ToolStripButton2"
		Me.btnDelete.ToolTipText = "Delete"
		'
		'btnSelectColumns
		'
		Me.btnSelectColumns.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.btnSelectColumns.Image = My.Resources.Resources.LayoutTableThreeColumn
		Me.btnSelectColumns.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.btnSelectColumns.Name = "btnSelectColumns"
		Me.btnSelectColumns.Size = New System.Drawing.Size(23, 22)
		Me.btnSelectColumns.Text = "ToolStripButton1"
		Me.btnSelectColumns.ToolTipText = "Change Columns"
		'
		'btnExportToExcel
		'
		Me.btnExportToExcel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.btnExportToExcel.Image = My.Resources.Resources.ExcelExport
		Me.btnExportToExcel.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.btnExportToExcel.Name = "btnExportToExcel"
		Me.btnExportToExcel.Size = New System.Drawing.Size(23, 22)
		Me.btnExportToExcel.Text = "ToolStripButton1"
		Me.btnExportToExcel.ToolTipText = "Export to Excel"
		'
		'btnMergeToWord
		'
		Me.btnMergeToWord.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.btnMergeToWord.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuBtnMergeToWord, Me.mnuSendEmailMerge, Me.ToolStripMenuItem2, Me.mnuBtnNewTemplate, Me.mnuBtnEditTemplate})
		Me.btnMergeToWord.Enabled = False
		Me.btnMergeToWord.Image = My.Resources.Resources.WordExport
		Me.btnMergeToWord.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.btnMergeToWord.Name = "btnMergeToWord"
		Me.btnMergeToWord.Size = New System.Drawing.Size(32, 22)
		Me.btnMergeToWord.Text = "Merge To Word"
		'
		'mnuBtnMergeToWord
		'
		Me.mnuBtnMergeToWord.Image = My.Resources.Resources.WordExport
		Me.mnuBtnMergeToWord.Name = "mnuBtnMergeToWord"
		Me.mnuBtnMergeToWord.Size = New System.Drawing.Size(169, 22)
		Me.mnuBtnMergeToWord.Text = "&Merge To Word"
		'
		'mnuSendEmailMerge
		'
		Me.mnuSendEmailMerge.Image = My.Resources.Resources.Mail
		Me.mnuSendEmailMerge.Name = "mnuSendEmailMerge"
		Me.mnuSendEmailMerge.Size = New System.Drawing.Size(169, 22)
		Me.mnuSendEmailMerge.Text = "&Send Email Merge"
		'
		'ToolStripMenuItem2
		'
		Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
		Me.ToolStripMenuItem2.Size = New System.Drawing.Size(166, 6)
		'
		'mnuBtnNewTemplate
		'
		Me.mnuBtnNewTemplate.Image = My.Resources.Resources.WordNew
		Me.mnuBtnNewTemplate.Name = "mnuBtnNewTemplate"
		Me.mnuBtnNewTemplate.Size = New System.Drawing.Size(169, 22)
		Me.mnuBtnNewTemplate.Text = "&New Template"
		'
		'mnuBtnEditTemplate
		'
		Me.mnuBtnEditTemplate.Image = My.Resources.Resources.WordOpen
		Me.mnuBtnEditTemplate.Name = "mnuBtnEditTemplate"
		Me.mnuBtnEditTemplate.Size = New System.Drawing.Size(169, 22)
		Me.mnuBtnEditTemplate.Text = "&Edit Template"
		'
		'btnSendMail
		'
		Me.btnSendMail.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.btnSendMail.Image = My.Resources.Resources.Mail
		Me.btnSendMail.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.btnSendMail.Name = "btnSendMail"
		Me.btnSendMail.Size = New System.Drawing.Size(23, 22)
		Me.btnSendMail.Text = "Send Mail"
		Me.btnSendMail.Visible = False
		'
		'btnPrint
		'
		Me.btnPrint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.btnPrint.Image = My.Resources.Resources.Printer
		Me.btnPrint.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.btnPrint.Name = "btnPrint"
		Me.btnPrint.Size = New System.Drawing.Size(23, 22)
		Me.btnPrint.Text = "Print"
		'
		'ToolStripSeparator1
		'
		Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
		Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
		'
		'btnShowFilterToolbar
		'
		Me.btnShowFilterToolbar.CheckOnClick = True
		Me.btnShowFilterToolbar.Image = My.Resources.Resources.Filter
		Me.btnShowFilterToolbar.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.btnShowFilterToolbar.Name = "btnShowFilterToolbar"
		Me.btnShowFilterToolbar.Size = New System.Drawing.Size(53, 22)
		Me.btnShowFilterToolbar.Text = "Filter"
		Me.btnShowFilterToolbar.ToolTipText = "Show Filter Toolbar"
		Me.btnShowFilterToolbar.Visible = False
		'
		'btnRefresh
		'
		Me.btnRefresh.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
		Me.btnRefresh.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.btnRefresh.Image = My.Resources.Resources.Refresh1
		Me.btnRefresh.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.btnRefresh.Name = "btnRefresh"
		Me.btnRefresh.Size = New System.Drawing.Size(23, 22)
		Me.btnRefresh.Text = "ToolStripButton1"
		Me.btnRefresh.ToolTipText = "Refresh List"
		'
		'btnGroup
		'
		Me.btnGroup.Image = My.Resources.Resources.InsertRow
		Me.btnGroup.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.btnGroup.Name = "btnGroup"
		Me.btnGroup.Size = New System.Drawing.Size(60, 22)
		Me.btnGroup.Text = "Group"
		'
		'RightToolStripPanel
		'
		Me.RightToolStripPanel.Location = New System.Drawing.Point(0, 0)
		Me.RightToolStripPanel.Name = "RightToolStripPanel"
		Me.RightToolStripPanel.Orientation = System.Windows.Forms.Orientation.Horizontal
		Me.RightToolStripPanel.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
		Me.RightToolStripPanel.Size = New System.Drawing.Size(0, 0)
		'
		'LeftToolStripPanel
		'
		Me.LeftToolStripPanel.Location = New System.Drawing.Point(0, 0)
		Me.LeftToolStripPanel.Name = "LeftToolStripPanel"
		Me.LeftToolStripPanel.Orientation = System.Windows.Forms.Orientation.Horizontal
		Me.LeftToolStripPanel.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
		Me.LeftToolStripPanel.Size = New System.Drawing.Size(0, 0)
		'
		'ContentPanel
		'
		Me.ContentPanel.Size = New System.Drawing.Size(495, 64)
		'
		'ToolStripContainer1
		'
		Me.ToolStripContainer1.BottomToolStripPanelVisible = False
		'
		'ToolStripContainer1.ContentPanel
		'
		Me.ToolStripContainer1.ContentPanel.Size = New System.Drawing.Size(495, 39)
		Me.ToolStripContainer1.Dock = System.Windows.Forms.DockStyle.Top
		Me.ToolStripContainer1.Location = New System.Drawing.Point(0, 0)
		Me.ToolStripContainer1.Name = "ToolStripContainer1"
		Me.ToolStripContainer1.Size = New System.Drawing.Size(495, 64)
		Me.ToolStripContainer1.TabIndex = 0
		Me.ToolStripContainer1.Text = "ToolStripContainer1"
		'
		'ToolStripContainer1.TopToolStripPanel
		'
		Me.ToolStripContainer1.TopToolStripPanel.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
		Me.ToolStripContainer1.Visible = False
		'
		'UltraFormattedTextEditor1
		'
		Me.UltraFormattedTextEditor1.Location = New System.Drawing.Point(0, 0)
		Me.UltraFormattedTextEditor1.Name = "UltraFormattedTextEditor1"
		Me.UltraFormattedTextEditor1.ScrollBarDisplayStyle = Infragistics.Win.UltraWinScrollBar.ScrollBarDisplayStyle.WhenNeeded
		Me.UltraFormattedTextEditor1.Size = New System.Drawing.Size(130, 23)
		Me.UltraFormattedTextEditor1.TabIndex = 3
		Me.UltraFormattedTextEditor1.TreatValueAs = Infragistics.Win.FormattedLinkLabel.TreatValueAs.FormattedText
		Me.UltraFormattedTextEditor1.Value = "UltraFormattedTextEditor1"
		Me.UltraFormattedTextEditor1.Visible = False
		'
		'pnlFooter
		'
		Me.pnlFooter.BackColor = System.Drawing.Color.White
		Me.pnlFooter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.pnlFooter.Controls.Add(Me.lblSearchString)
		Me.pnlFooter.Controls.Add(Me.picRemoveFilters)
		Me.pnlFooter.Controls.Add(Me.lblFooterText)
		Me.pnlFooter.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.pnlFooter.Location = New System.Drawing.Point(0, 214)
		Me.pnlFooter.Name = "pnlFooter"
		Me.pnlFooter.Size = New System.Drawing.Size(495, 17)
		Me.pnlFooter.TabIndex = 4
		'
		'picRemoveFilters
		'
		Me.picRemoveFilters.Dock = System.Windows.Forms.DockStyle.Left
		Me.picRemoveFilters.Image = My.Resources.Resources.FilterRemove
		Me.picRemoveFilters.Location = New System.Drawing.Point(8, 0)
		Me.picRemoveFilters.Name = "picRemoveFilters"
		Me.picRemoveFilters.Padding = New System.Windows.Forms.Padding(8, 0, 0, 0)
		Me.picRemoveFilters.Size = New System.Drawing.Size(24, 15)
		Me.picRemoveFilters.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.picRemoveFilters.TabIndex = 1
		Me.picRemoveFilters.TabStop = False
		Me.ToolTip1.SetToolTip(Me.picRemoveFilters, "Click to unfilter the list.")
		'
		'lblFooterText
		'
		Me.lblFooterText.AutoSize = True
		Me.lblFooterText.Dock = System.Windows.Forms.DockStyle.Left
		Me.lblFooterText.Location = New System.Drawing.Point(0, 0)
		Me.lblFooterText.Name = "lblFooterText"
		Me.lblFooterText.Padding = New System.Windows.Forms.Padding(8, 0, 0, 0)
		Me.lblFooterText.Size = New System.Drawing.Size(8, 13)
		Me.lblFooterText.TabIndex = 0
		'
		'ToolStripLabel1
		'
		Me.ToolStripLabel1.Name = "ToolStripLabel1"
		Me.ToolStripLabel1.Size = New System.Drawing.Size(23, 23)
		Me.ToolStripLabel1.Text = "ToolStripLabel1"
		'
		'lblSearchString
		'
		Me.lblSearchString.AutoSize = True
		Me.lblSearchString.Dock = System.Windows.Forms.DockStyle.Left
		Me.lblSearchString.Location = New System.Drawing.Point(32, 0)
		Me.lblSearchString.Name = "lblSearchString"
		Me.lblSearchString.Padding = New System.Windows.Forms.Padding(8, 0, 0, 0)
		Me.lblSearchString.Size = New System.Drawing.Size(8, 13)
		Me.lblSearchString.TabIndex = 2
		'
		'CSEDataGrid
		'
		Me.Controls.Add(Me.Datagrid)
		Me.Controls.Add(Me.pnlFooter)
		Me.Controls.Add(Me.tsMainToolStrip)
		Me.Controls.Add(Me.UltraFormattedTextEditor1)
		Me.Controls.Add(Me.StatusStrip)
		Me.Name = "CSEDataGrid"
		Me.Size = New System.Drawing.Size(495, 231)
		CType(Me.Datagrid, System.ComponentModel.ISupportInitialize).EndInit()
		Me.mnuGridRightClick.ResumeLayout(False)
		Me.StatusStrip.ResumeLayout(False)
		Me.StatusStrip.PerformLayout()
		Me.tsMainToolStrip.ResumeLayout(False)
		Me.tsMainToolStrip.PerformLayout()
		Me.ToolStripContainer1.ResumeLayout(False)
		Me.ToolStripContainer1.PerformLayout()
		Me.pnlFooter.ResumeLayout(False)
		Me.pnlFooter.PerformLayout()
		CType(Me.picRemoveFilters, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub

End Class
