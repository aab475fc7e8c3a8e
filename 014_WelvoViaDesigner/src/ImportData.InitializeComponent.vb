Partial Class ImportData
    Inherits BaseDialog

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ImportData))
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraGridBand1 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("DataMapItem", -1)
        Dim UltraGridColumn4 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("SourceField")
        Dim UltraGridColumn5 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("ACTFieldTable")
        Dim UltraGridColumn6 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("ACTField")
        Dim UltraGridColumn7 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("DupeCheck")
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraGridBand2 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("DataMapItem", -1)
        Dim UltraGridColumn8 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("SourceField")
        Dim UltraGridColumn9 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("ACTFieldTable")
        Dim UltraGridColumn10 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("ACTField")
        Dim UltraGridColumn11 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("DupeCheck")
        Dim UltraGridBand3 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("DataMapItem", -1)
        Dim UltraGridColumn12 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("SourceField")
        Dim UltraGridColumn1 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("ACTFieldTable")
        Dim UltraGridColumn2 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("ACTField")
        Dim UltraGridColumn3 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("DupeCheck")
        Dim UltraGridBand4 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("DataMapItem", -1)
        Dim UltraGridColumn13 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("SourceField")
        Dim UltraGridColumn14 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("ACTFieldTable")
        Dim UltraGridColumn15 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("ACTField")
        Dim UltraGridColumn16 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("DupeCheck")
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraGridBand5 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("DataMapItem", -1)
        Dim UltraGridColumn17 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("SourceField")
        Dim UltraGridColumn18 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("ACTField")
        Dim UltraGridColumn19 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("ACTFieldTable")
        Dim UltraGridColumn20 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("DupeCheck")
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraExplorerBarGroup4 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
        Dim UltraExplorerBarGroup1 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
        Dim UltraExplorerBarGroup18 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
        Dim UltraExplorerBarGroup25 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
        Dim UltraExplorerBarGroup2 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
        Dim UltraExplorerBarGroup3 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
        Dim UltraExplorerBarGroup6 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
        Dim UltraExplorerBarGroup7 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
        Dim UltraExplorerBarGroup8 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
        Dim UltraExplorerBarGroup9 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
        Dim UltraExplorerBarGroup10 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
        Dim UltraExplorerBarGroup5 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
        Dim UltraExplorerBarGroup19 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
        Dim UltraExplorerBarGroup20 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
        Dim UltraExplorerBarGroup21 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
        Dim UltraExplorerBarGroup22 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
        Dim UltraExplorerBarGroup23 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
        Dim UltraTab11 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab3 As Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab5 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        UltraTab3 = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab4 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Me.cboMatchSourceFields = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.cboMatchContactFields = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.cboMatchCompanyFields = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.cboMatchGroupFields = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.cboMatchOpportunityFields = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.cboMapFieldDescriptors = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.UltraExplorerBarContainerControl8 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.UltraExplorerBarContainerControl1 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtSelectStatement = New System.Windows.Forms.TextBox
        Me.txtConnectionString = New System.Windows.Forms.TextBox
        Me.btnChooseDataSource = New System.Windows.Forms.Button
        Me.optCSV = New System.Windows.Forms.RadioButton
        Me.optOtherDataSource = New System.Windows.Forms.RadioButton
        Me.txtSourceFile = New System.Windows.Forms.TextBox
        Me.btnBrowse = New System.Windows.Forms.Button
        Me.UltraExplorerBarContainerControl15 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
        Me.Label13 = New System.Windows.Forms.Label
        Me.grdPreview = New System.Windows.Forms.DataGridView
        Me.btnPreview = New System.Windows.Forms.Button
        Me.UltraExplorerBarContainerControl13 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
        Me.lblDatamapWarning = New System.Windows.Forms.Label
        Me.btnBrowseDataMap = New System.Windows.Forms.Button
        Me.txtDataMapPath = New System.Windows.Forms.TextBox
        Me.optCreateNewDataMap = New System.Windows.Forms.RadioButton
        Me.optLoadDataMap = New System.Windows.Forms.RadioButton
        Me.UltraExplorerBarContainerControl2 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.cboEntities = New System.Windows.Forms.ComboBox
        Me.UltraExplorerBarContainerControl16 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
        Me.Label14 = New System.Windows.Forms.Label
        Me.UltraExplorerBarContainerControl3 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
        Me.Label4 = New System.Windows.Forms.Label
        Me.UltraExplorerBarContainerControl4 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
        Me.GridContactMatch = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.DataMapItemBindingSource1 = New System.Windows.Forms.BindingSource(Me.components)
        Me.btnAddContactMatch = New System.Windows.Forms.Button
        Me.UltraExplorerBarContainerControl5 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
        Me.btnAddCompanyMatch = New System.Windows.Forms.Button
        Me.gridCompanyMatch = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.UltraExplorerBarContainerControl6 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
        Me.btnAddGroupMatch = New System.Windows.Forms.Button
        Me.gridGroupMatch = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.DataMapItemBindingSource2 = New System.Windows.Forms.BindingSource(Me.components)
        Me.UltraExplorerBarContainerControl17 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
        Me.btnAddOpportunityMatch = New System.Windows.Forms.Button
        Me.gridOpportunityMatch = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.UltraExplorerBarContainerControl11 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
        Me.Label10 = New System.Windows.Forms.Label
        Me.UltraExplorerBarContainerControl7 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
        Me.gridMap = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.UltraExplorerBarContainerControl10 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
        Me.Label8 = New System.Windows.Forms.Label
        Me.optSkip = New System.Windows.Forms.RadioButton
        Me.optUpdate = New System.Windows.Forms.RadioButton
        Me.optReplace = New System.Windows.Forms.RadioButton
        Me.UltraExplorerBarContainerControl9 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
        Me.txtNumRecordsToImport = New System.Windows.Forms.NumericUpDown
        Me.optImportFirstXXRecords = New System.Windows.Forms.RadioButton
        Me.optImportAll = New System.Windows.Forms.RadioButton
        Me.UltraExplorerBarContainerControl14 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
        Me.Label12 = New System.Windows.Forms.Label
        Me.btnSaveMap = New System.Windows.Forms.Button
        Me.UltraExplorerBarContainerControl12 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
        Me.Label11 = New System.Windows.Forms.Label
        Me.tabStart = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.UltraExplorerBar4 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar
        Me.tabSelectDataSource = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.UltraExplorerBar1 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar
        Me.tabSelectEntity = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.UltraExplorerBar2 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar
        Me.tabMatch = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.expParentMatching = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.tabDataMap = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.UltraExplorerBar3 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.UltraTabPageControl5 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.UltraExplorerBar5 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar
        Me.DataMapItemBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.tabMain = New Infragistics.Win.UltraWinTabControl.UltraTabControl
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnPrevious = New System.Windows.Forms.Button
        Me.btnNext = New System.Windows.Forms.Button
        CType(Me.cboMatchSourceFields, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboMatchContactFields, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboMatchCompanyFields, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboMatchGroupFields, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboMatchOpportunityFields, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboMapFieldDescriptors, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraExplorerBarContainerControl8.SuspendLayout()
        Me.UltraExplorerBarContainerControl1.SuspendLayout()
        Me.UltraExplorerBarContainerControl15.SuspendLayout()
        CType(Me.grdPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraExplorerBarContainerControl13.SuspendLayout()
        Me.UltraExplorerBarContainerControl2.SuspendLayout()
        Me.UltraExplorerBarContainerControl16.SuspendLayout()
        Me.UltraExplorerBarContainerControl3.SuspendLayout()
        Me.UltraExplorerBarContainerControl4.SuspendLayout()
        CType(Me.GridContactMatch, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataMapItemBindingSource1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraExplorerBarContainerControl5.SuspendLayout()
        CType(Me.gridCompanyMatch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraExplorerBarContainerControl6.SuspendLayout()
        CType(Me.gridGroupMatch, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataMapItemBindingSource2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraExplorerBarContainerControl17.SuspendLayout()
        CType(Me.gridOpportunityMatch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraExplorerBarContainerControl11.SuspendLayout()
        Me.UltraExplorerBarContainerControl7.SuspendLayout()
        CType(Me.gridMap, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraExplorerBarContainerControl10.SuspendLayout()
        Me.UltraExplorerBarContainerControl9.SuspendLayout()
        CType(Me.txtNumRecordsToImport, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraExplorerBarContainerControl14.SuspendLayout()
        Me.UltraExplorerBarContainerControl12.SuspendLayout()
        Me.tabStart.SuspendLayout()
        CType(Me.UltraExplorerBar4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraExplorerBar4.SuspendLayout()
        Me.tabSelectDataSource.SuspendLayout()
        CType(Me.UltraExplorerBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraExplorerBar1.SuspendLayout()
        Me.tabSelectEntity.SuspendLayout()
        CType(Me.UltraExplorerBar2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraExplorerBar2.SuspendLayout()
        Me.tabMatch.SuspendLayout()
        CType(Me.expParentMatching, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.expParentMatching.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.tabDataMap.SuspendLayout()
        CType(Me.UltraExplorerBar3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraExplorerBar3.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.UltraTabPageControl5.SuspendLayout()
        CType(Me.UltraExplorerBar5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraExplorerBar5.SuspendLayout()
        CType(Me.DataMapItemBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tabMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabMain.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlFooter
        '
        Me.pnlFooter.Location = New System.Drawing.Point(0, 500)
        Me.pnlFooter.Size = New System.Drawing.Size(685, 25)
        Me.pnlFooter.Visible = False
        '
        'cboMatchSourceFields
        '
        Me.cboMatchSourceFields.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        Me.cboMatchSourceFields.LimitToList = True
        Me.cboMatchSourceFields.Location = New System.Drawing.Point(451, 7)
        Me.cboMatchSourceFields.Name = "cboMatchSourceFields"
        Me.cboMatchSourceFields.Size = New System.Drawing.Size(144, 21)
        Me.cboMatchSourceFields.SortStyle = Infragistics.Win.ValueListSortStyle.Ascending
        Me.cboMatchSourceFields.SyncWithCurrencyManager = False
        Me.cboMatchSourceFields.TabIndex = 3
        '
        'cboMatchContactFields
        '
        Me.cboMatchContactFields.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        Me.cboMatchContactFields.LimitToList = True
        Me.cboMatchContactFields.Location = New System.Drawing.Point(301, 6)
        Me.cboMatchContactFields.Name = "cboMatchContactFields"
        Me.cboMatchContactFields.Size = New System.Drawing.Size(144, 21)
        Me.cboMatchContactFields.SortStyle = Infragistics.Win.ValueListSortStyle.Ascending
        Me.cboMatchContactFields.SyncWithCurrencyManager = False
        Me.cboMatchContactFields.TabIndex = 4
        '
        'cboMatchCompanyFields
        '
        Me.cboMatchCompanyFields.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        Me.cboMatchCompanyFields.LimitToList = True
        Me.cboMatchCompanyFields.Location = New System.Drawing.Point(3, 6)
        Me.cboMatchCompanyFields.Name = "cboMatchCompanyFields"
        Me.cboMatchCompanyFields.Size = New System.Drawing.Size(144, 21)
        Me.cboMatchCompanyFields.SortStyle = Infragistics.Win.ValueListSortStyle.Ascending
        Me.cboMatchCompanyFields.SyncWithCurrencyManager = False
        Me.cboMatchCompanyFields.TabIndex = 9
        '
        'cboMatchGroupFields
        '
        Me.cboMatchGroupFields.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        Me.cboMatchGroupFields.LimitToList = True
        Me.cboMatchGroupFields.Location = New System.Drawing.Point(152, 6)
        Me.cboMatchGroupFields.Name = "cboMatchGroupFields"
        Me.cboMatchGroupFields.Size = New System.Drawing.Size(144, 21)
        Me.cboMatchGroupFields.SortStyle = Infragistics.Win.ValueListSortStyle.Ascending
        Me.cboMatchGroupFields.SyncWithCurrencyManager = False
        Me.cboMatchGroupFields.TabIndex = 8
        '
        'cboMatchOpportunityFields
        '
        Me.cboMatchOpportunityFields.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        Me.cboMatchOpportunityFields.LimitToList = True
        Me.cboMatchOpportunityFields.Location = New System.Drawing.Point(601, 6)
        Me.cboMatchOpportunityFields.Name = "cboMatchOpportunityFields"
        Me.cboMatchOpportunityFields.Size = New System.Drawing.Size(80, 21)
        Me.cboMatchOpportunityFields.SortStyle = Infragistics.Win.ValueListSortStyle.Ascending
        Me.cboMatchOpportunityFields.SyncWithCurrencyManager = False
        Me.cboMatchOpportunityFields.TabIndex = 10
        '
        'cboMapFieldDescriptors
        '
        Me.cboMapFieldDescriptors.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        Me.cboMapFieldDescriptors.LimitToList = True
        Me.cboMapFieldDescriptors.Location = New System.Drawing.Point(5, 3)
        Me.cboMapFieldDescriptors.Name = "cboMapFieldDescriptors"
        Me.cboMapFieldDescriptors.Size = New System.Drawing.Size(144, 21)
        Me.cboMapFieldDescriptors.SortStyle = Infragistics.Win.ValueListSortStyle.Ascending
        Me.cboMapFieldDescriptors.SyncWithCurrencyManager = False
        Me.cboMapFieldDescriptors.TabIndex = 3
        Me.cboMapFieldDescriptors.Visible = False
        '
        'UltraExplorerBarContainerControl8
        '
        Me.UltraExplorerBarContainerControl8.Controls.Add(Me.Label3)
        Me.UltraExplorerBarContainerControl8.Controls.Add(Me.Label5)
        Me.UltraExplorerBarContainerControl8.Location = New System.Drawing.Point(28, 47)
        Me.UltraExplorerBarContainerControl8.Name = "UltraExplorerBarContainerControl8"
        Me.UltraExplorerBarContainerControl8.Size = New System.Drawing.Size(636, 93)
        Me.UltraExplorerBarContainerControl8.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(113, 51)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(419, 26)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Use this utilty to import data from an external source into your ACT! Custom Sub-" & _
            "Entities." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Click Next to continue."
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(162, 14)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(295, 37)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "Data Import Wizard"
        '
        'UltraExplorerBarContainerControl1
        '
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.Label1)
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.Label6)
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.Label9)
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.txtSelectStatement)
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.txtConnectionString)
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.btnChooseDataSource)
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.optCSV)
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.optOtherDataSource)
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.txtSourceFile)
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.btnBrowse)
        Me.UltraExplorerBarContainerControl1.Location = New System.Drawing.Point(28, 47)
        Me.UltraExplorerBarContainerControl1.Name = "UltraExplorerBarContainerControl1"
        Me.UltraExplorerBarContainerControl1.Size = New System.Drawing.Size(636, 158)
        Me.UltraExplorerBarContainerControl1.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(5, 41)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Source FileName"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(5, 130)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(99, 13)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "SELECT Statement"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Location = New System.Drawing.Point(5, 109)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(91, 13)
        Me.Label9.TabIndex = 8
        Me.Label9.Text = "Connection String"
        '
        'txtSelectStatement
        '
        Me.txtSelectStatement.Enabled = False
        Me.txtSelectStatement.Location = New System.Drawing.Point(107, 127)
        Me.txtSelectStatement.Name = "txtSelectStatement"
        Me.txtSelectStatement.Size = New System.Drawing.Size(249, 20)
        Me.txtSelectStatement.TabIndex = 9
        '
        'txtConnectionString
        '
        Me.txtConnectionString.Enabled = False
        Me.txtConnectionString.Location = New System.Drawing.Point(107, 106)
        Me.txtConnectionString.Name = "txtConnectionString"
        Me.txtConnectionString.Size = New System.Drawing.Size(249, 20)
        Me.txtConnectionString.TabIndex = 6
        '
        'btnChooseDataSource
        '
        Me.btnChooseDataSource.Enabled = False
        Me.btnChooseDataSource.Location = New System.Drawing.Point(362, 103)
        Me.btnChooseDataSource.Name = "btnChooseDataSource"
        Me.btnChooseDataSource.Size = New System.Drawing.Size(25, 23)
        Me.btnChooseDataSource.TabIndex = 7
        Me.btnChooseDataSource.Text = "..."
        Me.btnChooseDataSource.UseVisualStyleBackColor = True
        '
        'optCSV
        '
        Me.optCSV.AutoSize = True
        Me.optCSV.BackColor = System.Drawing.Color.Transparent
        Me.optCSV.Checked = True
        Me.optCSV.Location = New System.Drawing.Point(6, 19)
        Me.optCSV.Name = "optCSV"
        Me.optCSV.Size = New System.Drawing.Size(65, 17)
        Me.optCSV.TabIndex = 5
        Me.optCSV.TabStop = True
        Me.optCSV.Text = "CSV File"
        Me.optCSV.UseVisualStyleBackColor = False
        '
        'optOtherDataSource
        '
        Me.optOtherDataSource.AutoSize = True
        Me.optOtherDataSource.BackColor = System.Drawing.Color.Transparent
        Me.optOtherDataSource.Location = New System.Drawing.Point(6, 83)
        Me.optOtherDataSource.Name = "optOtherDataSource"
        Me.optOtherDataSource.Size = New System.Drawing.Size(114, 17)
        Me.optOtherDataSource.TabIndex = 4
        Me.optOtherDataSource.Text = "Other Data Source"
        Me.optOtherDataSource.UseVisualStyleBackColor = False
        '
        'txtSourceFile
        '
        Me.txtSourceFile.Location = New System.Drawing.Point(107, 38)
        Me.txtSourceFile.Name = "txtSourceFile"
        Me.txtSourceFile.Size = New System.Drawing.Size(249, 20)
        Me.txtSourceFile.TabIndex = 1
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(362, 35)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(25, 23)
        Me.btnBrowse.TabIndex = 2
        Me.btnBrowse.Text = "..."
        Me.btnBrowse.UseVisualStyleBackColor = True
        '
        'UltraExplorerBarContainerControl15
        '
        Me.UltraExplorerBarContainerControl15.Controls.Add(Me.Label13)
        Me.UltraExplorerBarContainerControl15.Controls.Add(Me.grdPreview)
        Me.UltraExplorerBarContainerControl15.Controls.Add(Me.btnPreview)
        Me.UltraExplorerBarContainerControl15.Location = New System.Drawing.Point(28, 262)
        Me.UltraExplorerBarContainerControl15.Name = "UltraExplorerBarContainerControl15"
        Me.UltraExplorerBarContainerControl15.Size = New System.Drawing.Size(619, 0)
        Me.UltraExplorerBarContainerControl15.TabIndex = 1
        Me.UltraExplorerBarContainerControl15.Visible = False
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Location = New System.Drawing.Point(84, 5)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(274, 13)
        Me.Label13.TabIndex = 2
        Me.Label13.Text = "This will show you the contents of the data you selected."
        '
        'grdPreview
        '
        Me.grdPreview.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdPreview.Location = New System.Drawing.Point(3, 29)
        Me.grdPreview.Name = "grdPreview"
        Me.grdPreview.Size = New System.Drawing.Size(613, 228)
        Me.grdPreview.TabIndex = 1
        '
        'btnPreview
        '
        Me.btnPreview.Location = New System.Drawing.Point(3, 0)
        Me.btnPreview.Name = "btnPreview"
        Me.btnPreview.Size = New System.Drawing.Size(75, 23)
        Me.btnPreview.TabIndex = 0
        Me.btnPreview.Text = "Preview"
        Me.btnPreview.UseVisualStyleBackColor = True
        '
        'UltraExplorerBarContainerControl13
        '
        Me.UltraExplorerBarContainerControl13.Controls.Add(Me.lblDatamapWarning)
        Me.UltraExplorerBarContainerControl13.Controls.Add(Me.btnBrowseDataMap)
        Me.UltraExplorerBarContainerControl13.Controls.Add(Me.txtDataMapPath)
        Me.UltraExplorerBarContainerControl13.Controls.Add(Me.optCreateNewDataMap)
        Me.UltraExplorerBarContainerControl13.Controls.Add(Me.optLoadDataMap)
        Me.UltraExplorerBarContainerControl13.Location = New System.Drawing.Point(28, 47)
        Me.UltraExplorerBarContainerControl13.Name = "UltraExplorerBarContainerControl13"
        Me.UltraExplorerBarContainerControl13.Size = New System.Drawing.Size(636, 78)
        Me.UltraExplorerBarContainerControl13.TabIndex = 1
        '
        'lblDatamapWarning
        '
        Me.lblDatamapWarning.Location = New System.Drawing.Point(269, 47)
        Me.lblDatamapWarning.Name = "lblDatamapWarning"
        Me.lblDatamapWarning.Size = New System.Drawing.Size(222, 29)
        Me.lblDatamapWarning.TabIndex = 4
        Me.lblDatamapWarning.Text = "Warning:  Data maps created prior to version 5.0.0.1 will need to be recreated."
        '
        'btnBrowseDataMap
        '
        Me.btnBrowseDataMap.Location = New System.Drawing.Point(236, 47)
        Me.btnBrowseDataMap.Name = "btnBrowseDataMap"
        Me.btnBrowseDataMap.Size = New System.Drawing.Size(27, 23)
        Me.btnBrowseDataMap.TabIndex = 3
        Me.btnBrowseDataMap.Text = "..."
        Me.btnBrowseDataMap.UseVisualStyleBackColor = True
        '
        'txtDataMapPath
        '
        Me.txtDataMapPath.Location = New System.Drawing.Point(25, 49)
        Me.txtDataMapPath.Name = "txtDataMapPath"
        Me.txtDataMapPath.Size = New System.Drawing.Size(205, 20)
        Me.txtDataMapPath.TabIndex = 2
        '
        'optCreateNewDataMap
        '
        Me.optCreateNewDataMap.AutoSize = True
        Me.optCreateNewDataMap.BackColor = System.Drawing.Color.Transparent
        Me.optCreateNewDataMap.Checked = True
        Me.optCreateNewDataMap.Location = New System.Drawing.Point(3, 3)
        Me.optCreateNewDataMap.Name = "optCreateNewDataMap"
        Me.optCreateNewDataMap.Size = New System.Drawing.Size(113, 17)
        Me.optCreateNewDataMap.TabIndex = 0
        Me.optCreateNewDataMap.TabStop = True
        Me.optCreateNewDataMap.Text = "Create New Import"
        Me.optCreateNewDataMap.UseVisualStyleBackColor = False
        '
        'optLoadDataMap
        '
        Me.optLoadDataMap.AutoSize = True
        Me.optLoadDataMap.BackColor = System.Drawing.Color.Transparent
        Me.optLoadDataMap.Location = New System.Drawing.Point(3, 26)
        Me.optLoadDataMap.Name = "optLoadDataMap"
        Me.optLoadDataMap.Size = New System.Drawing.Size(138, 17)
        Me.optLoadDataMap.TabIndex = 1
        Me.optLoadDataMap.Text = "Load Existing Data Map"
        Me.optLoadDataMap.UseVisualStyleBackColor = False
        '
        'UltraExplorerBarContainerControl2
        '
        Me.UltraExplorerBarContainerControl2.Controls.Add(Me.Label7)
        Me.UltraExplorerBarContainerControl2.Controls.Add(Me.Label2)
        Me.UltraExplorerBarContainerControl2.Controls.Add(Me.cboEntities)
        Me.UltraExplorerBarContainerControl2.Location = New System.Drawing.Point(28, 182)
        Me.UltraExplorerBarContainerControl2.Name = "UltraExplorerBarContainerControl2"
        Me.UltraExplorerBarContainerControl2.Size = New System.Drawing.Size(636, 70)
        Me.UltraExplorerBarContainerControl2.TabIndex = 0
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Location = New System.Drawing.Point(11, 10)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(172, 13)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "Choose the sub-entity to import into"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(22, 38)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(33, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Entity"
        '
        'cboEntities
        '
        Me.cboEntities.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboEntities.FormattingEnabled = True
        Me.cboEntities.Location = New System.Drawing.Point(61, 35)
        Me.cboEntities.Name = "cboEntities"
        Me.cboEntities.Size = New System.Drawing.Size(190, 21)
        Me.cboEntities.Sorted = True
        Me.cboEntities.TabIndex = 1
        '
        'UltraExplorerBarContainerControl16
        '
        Me.UltraExplorerBarContainerControl16.Controls.Add(Me.Label14)
        Me.UltraExplorerBarContainerControl16.Location = New System.Drawing.Point(28, 309)
        Me.UltraExplorerBarContainerControl16.Name = "UltraExplorerBarContainerControl16"
        Me.UltraExplorerBarContainerControl16.Size = New System.Drawing.Size(636, 45)
        Me.UltraExplorerBarContainerControl16.TabIndex = 2
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Location = New System.Drawing.Point(4, 4)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(627, 41)
        Me.Label14.TabIndex = 0
        Me.Label14.Text = "Please confirm that this information is correct before continuing.  You will not b" & _
            "e able to come back to this screen after clicking Next."
        '
        'UltraExplorerBarContainerControl3
        '
        Me.UltraExplorerBarContainerControl3.AutoSize = True
        Me.UltraExplorerBarContainerControl3.Controls.Add(Me.Label4)
        Me.UltraExplorerBarContainerControl3.Location = New System.Drawing.Point(28, 47)
        Me.UltraExplorerBarContainerControl3.Name = "UltraExplorerBarContainerControl3"
        Me.UltraExplorerBarContainerControl3.Size = New System.Drawing.Size(622, 29)
        Me.UltraExplorerBarContainerControl3.TabIndex = 0
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(0, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(619, 29)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = resources.GetString("Label4.Text")
        '
        'UltraExplorerBarContainerControl4
        '
        Me.UltraExplorerBarContainerControl4.AutoSize = True
        Me.UltraExplorerBarContainerControl4.Controls.Add(Me.GridContactMatch)
        Me.UltraExplorerBarContainerControl4.Controls.Add(Me.btnAddContactMatch)
        Me.UltraExplorerBarContainerControl4.Location = New System.Drawing.Point(28, 129)
        Me.UltraExplorerBarContainerControl4.Name = "UltraExplorerBarContainerControl4"
        Me.UltraExplorerBarContainerControl4.Size = New System.Drawing.Size(619, 99)
        Me.UltraExplorerBarContainerControl4.TabIndex = 1
        '
        'GridContactMatch
        '
        Me.GridContactMatch.DataSource = Me.DataMapItemBindingSource1
        Appearance4.BackColor = System.Drawing.Color.Transparent
        Me.GridContactMatch.DisplayLayout.Appearance = Appearance4
        UltraGridColumn4.EditorControl = Me.cboMatchSourceFields
        UltraGridColumn4.ExcludeFromColumnChooser = Infragistics.Win.UltraWinGrid.ExcludeFromColumnChooser.[True]
        UltraGridColumn4.Header.Caption = "DataSource Field"
        UltraGridColumn4.Header.VisiblePosition = 1
        UltraGridColumn4.Width = 250
        UltraGridColumn5.Header.VisiblePosition = 2
        UltraGridColumn5.Hidden = True
        UltraGridColumn6.EditorControl = Me.cboMatchContactFields
        UltraGridColumn6.ExcludeFromColumnChooser = Infragistics.Win.UltraWinGrid.ExcludeFromColumnChooser.[True]
        UltraGridColumn6.Header.Caption = "ACT! Field"
        UltraGridColumn6.Header.VisiblePosition = 0
        UltraGridColumn6.Width = 250
        UltraGridColumn7.Header.VisiblePosition = 3
        UltraGridColumn7.Hidden = True
        UltraGridBand1.Columns.AddRange(New Object() {UltraGridColumn4, UltraGridColumn5, UltraGridColumn6, UltraGridColumn7})
        Me.GridContactMatch.DisplayLayout.BandsSerializer.Add(UltraGridBand1)
        Me.GridContactMatch.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.[True]
        Me.GridContactMatch.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GridContactMatch.Location = New System.Drawing.Point(80, 0)
        Me.GridContactMatch.Name = "GridContactMatch"
        Me.GridContactMatch.Size = New System.Drawing.Size(522, 96)
        Me.GridContactMatch.TabIndex = 2
        '
        'DataMapItemBindingSource1
        '
        Me.DataMapItemBindingSource1.DataSource = GetType(ImportHelper.DataMapItem)
        '
        'btnAddContactMatch
        '
        Me.btnAddContactMatch.Location = New System.Drawing.Point(3, 0)
        Me.btnAddContactMatch.Name = "btnAddContactMatch"
        Me.btnAddContactMatch.Size = New System.Drawing.Size(75, 23)
        Me.btnAddContactMatch.TabIndex = 1
        Me.btnAddContactMatch.Text = "Add"
        Me.btnAddContactMatch.UseVisualStyleBackColor = True
        '
        'UltraExplorerBarContainerControl5
        '
        Me.UltraExplorerBarContainerControl5.AutoSize = True
        Me.UltraExplorerBarContainerControl5.Controls.Add(Me.btnAddCompanyMatch)
        Me.UltraExplorerBarContainerControl5.Controls.Add(Me.gridCompanyMatch)
        Me.UltraExplorerBarContainerControl5.Location = New System.Drawing.Point(28, 281)
        Me.UltraExplorerBarContainerControl5.Name = "UltraExplorerBarContainerControl5"
        Me.UltraExplorerBarContainerControl5.Size = New System.Drawing.Size(619, 99)
        Me.UltraExplorerBarContainerControl5.TabIndex = 2
        '
        'btnAddCompanyMatch
        '
        Me.btnAddCompanyMatch.Location = New System.Drawing.Point(3, 0)
        Me.btnAddCompanyMatch.Name = "btnAddCompanyMatch"
        Me.btnAddCompanyMatch.Size = New System.Drawing.Size(75, 23)
        Me.btnAddCompanyMatch.TabIndex = 1
        Me.btnAddCompanyMatch.Text = "Add"
        Me.btnAddCompanyMatch.UseVisualStyleBackColor = True
        '
        'gridCompanyMatch
        '
        Me.gridCompanyMatch.DataSource = Me.DataMapItemBindingSource1
        Appearance5.BackColor = System.Drawing.Color.Transparent
        Me.gridCompanyMatch.DisplayLayout.Appearance = Appearance5
        UltraGridColumn8.EditorControl = Me.cboMatchSourceFields
        UltraGridColumn8.ExcludeFromColumnChooser = Infragistics.Win.UltraWinGrid.ExcludeFromColumnChooser.[True]
        UltraGridColumn8.Header.Caption = "DataSource Field"
        UltraGridColumn8.Header.VisiblePosition = 1
        UltraGridColumn8.Width = 250
        UltraGridColumn9.Header.VisiblePosition = 2
        UltraGridColumn9.Hidden = True
        UltraGridColumn10.EditorControl = Me.cboMatchCompanyFields
        UltraGridColumn10.ExcludeFromColumnChooser = Infragistics.Win.UltraWinGrid.ExcludeFromColumnChooser.[True]
        UltraGridColumn10.Header.Caption = "ACT! Field"
        UltraGridColumn10.Header.VisiblePosition = 0
        UltraGridColumn10.Width = 250
        UltraGridColumn11.Header.VisiblePosition = 3
        UltraGridColumn11.Hidden = True
        UltraGridBand2.Columns.AddRange(New Object() {UltraGridColumn8, UltraGridColumn9, UltraGridColumn10, UltraGridColumn11})
        Me.gridCompanyMatch.DisplayLayout.BandsSerializer.Add(UltraGridBand2)
        Me.gridCompanyMatch.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.[True]
        Me.gridCompanyMatch.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gridCompanyMatch.Location = New System.Drawing.Point(80, 0)
        Me.gridCompanyMatch.Name = "gridCompanyMatch"
        Me.gridCompanyMatch.Size = New System.Drawing.Size(522, 96)
        Me.gridCompanyMatch.TabIndex = 0
        '
        'UltraExplorerBarContainerControl6
        '
        Me.UltraExplorerBarContainerControl6.AutoSize = True
        Me.UltraExplorerBarContainerControl6.Controls.Add(Me.btnAddGroupMatch)
        Me.UltraExplorerBarContainerControl6.Controls.Add(Me.gridGroupMatch)
        Me.UltraExplorerBarContainerControl6.Location = New System.Drawing.Point(28, 433)
        Me.UltraExplorerBarContainerControl6.Name = "UltraExplorerBarContainerControl6"
        Me.UltraExplorerBarContainerControl6.Size = New System.Drawing.Size(619, 102)
        Me.UltraExplorerBarContainerControl6.TabIndex = 3
        '
        'btnAddGroupMatch
        '
        Me.btnAddGroupMatch.Location = New System.Drawing.Point(3, 3)
        Me.btnAddGroupMatch.Name = "btnAddGroupMatch"
        Me.btnAddGroupMatch.Size = New System.Drawing.Size(75, 23)
        Me.btnAddGroupMatch.TabIndex = 1
        Me.btnAddGroupMatch.Text = "Add"
        Me.btnAddGroupMatch.UseVisualStyleBackColor = True
        '
        'gridGroupMatch
        '
        Me.gridGroupMatch.DataSource = Me.DataMapItemBindingSource2
        UltraGridColumn12.EditorControl = Me.cboMatchSourceFields
        UltraGridColumn12.ExcludeFromColumnChooser = Infragistics.Win.UltraWinGrid.ExcludeFromColumnChooser.[True]
        UltraGridColumn12.Header.Caption = "DataSource Field"
        UltraGridColumn12.Header.VisiblePosition = 1
        UltraGridColumn12.Width = 250
        UltraGridColumn1.Header.VisiblePosition = 2
        UltraGridColumn1.Hidden = True
        UltraGridColumn2.EditorControl = Me.cboMatchGroupFields
        UltraGridColumn2.ExcludeFromColumnChooser = Infragistics.Win.UltraWinGrid.ExcludeFromColumnChooser.[True]
        UltraGridColumn2.Header.Caption = "ACT! Field"
        UltraGridColumn2.Header.VisiblePosition = 0
        UltraGridColumn2.Width = 250
        UltraGridColumn3.Header.VisiblePosition = 3
        UltraGridColumn3.Hidden = True
        UltraGridBand3.Columns.AddRange(New Object() {UltraGridColumn12, UltraGridColumn1, UltraGridColumn2, UltraGridColumn3})
        Me.gridGroupMatch.DisplayLayout.BandsSerializer.Add(UltraGridBand3)
        Me.gridGroupMatch.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.[True]
        Me.gridGroupMatch.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gridGroupMatch.Location = New System.Drawing.Point(80, 3)
        Me.gridGroupMatch.Name = "gridGroupMatch"
        Me.gridGroupMatch.Size = New System.Drawing.Size(522, 96)
        Me.gridGroupMatch.TabIndex = 0
        '
        'DataMapItemBindingSource2
        '
        Me.DataMapItemBindingSource2.DataSource = GetType(ImportHelper.DataMapItem)
        '
        'UltraExplorerBarContainerControl17
        '
        Me.UltraExplorerBarContainerControl17.Controls.Add(Me.btnAddOpportunityMatch)
        Me.UltraExplorerBarContainerControl17.Controls.Add(Me.gridOpportunityMatch)
        Me.UltraExplorerBarContainerControl17.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraExplorerBarContainerControl17.Name = "UltraExplorerBarContainerControl17"
        Me.UltraExplorerBarContainerControl17.Size = New System.Drawing.Size(619, 103)
        Me.UltraExplorerBarContainerControl17.TabIndex = 4
        '
        'btnAddOpportunityMatch
        '
        Me.btnAddOpportunityMatch.Location = New System.Drawing.Point(3, 3)
        Me.btnAddOpportunityMatch.Name = "btnAddOpportunityMatch"
        Me.btnAddOpportunityMatch.Size = New System.Drawing.Size(75, 23)
        Me.btnAddOpportunityMatch.TabIndex = 3
        Me.btnAddOpportunityMatch.Text = "Add"
        Me.btnAddOpportunityMatch.UseVisualStyleBackColor = True
        '
        'gridOpportunityMatch
        '
        Me.gridOpportunityMatch.DataSource = Me.DataMapItemBindingSource2
        UltraGridColumn13.EditorControl = Me.cboMatchSourceFields
        UltraGridColumn13.ExcludeFromColumnChooser = Infragistics.Win.UltraWinGrid.ExcludeFromColumnChooser.[True]
        UltraGridColumn13.Header.Caption = "DataSource Field"
        UltraGridColumn13.Header.VisiblePosition = 1
        UltraGridColumn13.Width = 250
        UltraGridColumn14.Header.VisiblePosition = 2
        UltraGridColumn14.Hidden = True
        UltraGridColumn15.EditorControl = Me.cboMatchOpportunityFields
        UltraGridColumn15.ExcludeFromColumnChooser = Infragistics.Win.UltraWinGrid.ExcludeFromColumnChooser.[True]
        UltraGridColumn15.Header.Caption = "ACT! Field"
        UltraGridColumn15.Header.VisiblePosition = 0
        UltraGridColumn15.Width = 250
        UltraGridColumn16.Header.VisiblePosition = 3
        UltraGridColumn16.Hidden = True
        UltraGridBand4.Columns.AddRange(New Object() {UltraGridColumn13, UltraGridColumn14, UltraGridColumn15, UltraGridColumn16})
        Me.gridOpportunityMatch.DisplayLayout.BandsSerializer.Add(UltraGridBand4)
        Me.gridOpportunityMatch.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.[True]
        Me.gridOpportunityMatch.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gridOpportunityMatch.Location = New System.Drawing.Point(80, 3)
        Me.gridOpportunityMatch.Name = "gridOpportunityMatch"
        Me.gridOpportunityMatch.Size = New System.Drawing.Size(522, 96)
        Me.gridOpportunityMatch.TabIndex = 2
        '
        'UltraExplorerBarContainerControl11
        '
        Me.UltraExplorerBarContainerControl11.Controls.Add(Me.Label10)
        Me.UltraExplorerBarContainerControl11.Location = New System.Drawing.Point(28, 47)
        Me.UltraExplorerBarContainerControl11.Name = "UltraExplorerBarContainerControl11"
        Me.UltraExplorerBarContainerControl11.Size = New System.Drawing.Size(636, 45)
        Me.UltraExplorerBarContainerControl11.TabIndex = 1
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Location = New System.Drawing.Point(-3, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(622, 41)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = resources.GetString("Label10.Text")
        '
        'UltraExplorerBarContainerControl7
        '
        Me.UltraExplorerBarContainerControl7.Controls.Add(Me.gridMap)
        Me.UltraExplorerBarContainerControl7.Location = New System.Drawing.Point(28, 149)
        Me.UltraExplorerBarContainerControl7.Name = "UltraExplorerBarContainerControl7"
        Me.UltraExplorerBarContainerControl7.Size = New System.Drawing.Size(636, 230)
        Me.UltraExplorerBarContainerControl7.TabIndex = 0
        '
        'gridMap
        '
        Appearance2.BackColor = System.Drawing.Color.Transparent
        Me.gridMap.DisplayLayout.Appearance = Appearance2
        UltraGridColumn17.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.CellSelect
        UltraGridColumn17.Header.Caption = "Source Field"
        UltraGridColumn17.Header.VisiblePosition = 0
        UltraGridColumn17.Width = 150
        UltraGridColumn18.EditorControl = Me.cboMapFieldDescriptors
        UltraGridColumn18.ExcludeFromColumnChooser = Infragistics.Win.UltraWinGrid.ExcludeFromColumnChooser.[True]
        UltraGridColumn18.Header.Caption = "ACT! Field"
        UltraGridColumn18.Header.VisiblePosition = 1
        UltraGridColumn18.Width = 150
        UltraGridColumn19.Header.VisiblePosition = 3
        UltraGridColumn19.Hidden = True
        UltraGridColumn20.Header.Caption = "Dupe Check"
        UltraGridColumn20.Header.VisiblePosition = 2
        UltraGridBand5.Columns.AddRange(New Object() {UltraGridColumn17, UltraGridColumn18, UltraGridColumn19, UltraGridColumn20})
        Me.gridMap.DisplayLayout.BandsSerializer.Add(UltraGridBand5)
        Me.gridMap.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.None
        Appearance1.BackColor = System.Drawing.Color.Transparent
        Me.gridMap.DisplayLayout.Override.CardAreaAppearance = Appearance1
        Me.gridMap.DisplayLayout.Override.CellPadding = 3
        Appearance3.TextHAlignAsString = "Left"
        Me.gridMap.DisplayLayout.Override.HeaderAppearance = Appearance3
        Me.gridMap.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle
        Appearance6.BorderColor = System.Drawing.Color.LightGray
        Appearance6.TextVAlignAsString = "Middle"
        Me.gridMap.DisplayLayout.Override.RowAppearance = Appearance6
        Me.gridMap.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        Appearance7.BackColor = System.Drawing.Color.LightSteelBlue
        Appearance7.BorderColor = System.Drawing.Color.Black
        Appearance7.ForeColor = System.Drawing.Color.Black
        Me.gridMap.DisplayLayout.Override.SelectedRowAppearance = Appearance7
        Me.gridMap.DisplayLayout.RowConnectorStyle = Infragistics.Win.UltraWinGrid.RowConnectorStyle.None
        Me.gridMap.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridMap.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gridMap.Location = New System.Drawing.Point(0, 0)
        Me.gridMap.Name = "gridMap"
        Me.gridMap.Size = New System.Drawing.Size(636, 230)
        Me.gridMap.TabIndex = 2
        '
        'UltraExplorerBarContainerControl10
        '
        Me.UltraExplorerBarContainerControl10.Controls.Add(Me.Label8)
        Me.UltraExplorerBarContainerControl10.Controls.Add(Me.optSkip)
        Me.UltraExplorerBarContainerControl10.Controls.Add(Me.optUpdate)
        Me.UltraExplorerBarContainerControl10.Controls.Add(Me.optReplace)
        Me.UltraExplorerBarContainerControl10.Location = New System.Drawing.Point(28, 47)
        Me.UltraExplorerBarContainerControl10.Name = "UltraExplorerBarContainerControl10"
        Me.UltraExplorerBarContainerControl10.Size = New System.Drawing.Size(619, 72)
        Me.UltraExplorerBarContainerControl10.TabIndex = 1
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Location = New System.Drawing.Point(4, 9)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(111, 13)
        Me.Label8.TabIndex = 3
        Me.Label8.Text = "If a duplicate is found,"
        '
        'optSkip
        '
        Me.optSkip.AutoSize = True
        Me.optSkip.BackColor = System.Drawing.Color.Transparent
        Me.optSkip.Checked = True
        Me.optSkip.Location = New System.Drawing.Point(4, 52)
        Me.optSkip.Name = "optSkip"
        Me.optSkip.Size = New System.Drawing.Size(46, 17)
        Me.optSkip.TabIndex = 2
        Me.optSkip.TabStop = True
        Me.optSkip.Text = "Skip"
        Me.optSkip.UseVisualStyleBackColor = False
        '
        'optUpdate
        '
        Me.optUpdate.AutoSize = True
        Me.optUpdate.BackColor = System.Drawing.Color.Transparent
        Me.optUpdate.Location = New System.Drawing.Point(4, 28)
        Me.optUpdate.Name = "optUpdate"
        Me.optUpdate.Size = New System.Drawing.Size(114, 17)
        Me.optUpdate.TabIndex = 1
        Me.optUpdate.Text = "Update the record."
        Me.optUpdate.UseVisualStyleBackColor = False
        '
        'optReplace
        '
        Me.optReplace.AutoSize = True
        Me.optReplace.BackColor = System.Drawing.Color.Transparent
        Me.optReplace.Location = New System.Drawing.Point(146, 28)
        Me.optReplace.Name = "optReplace"
        Me.optReplace.Size = New System.Drawing.Size(442, 17)
        Me.optReplace.TabIndex = 0
        Me.optReplace.Text = "Replace entire record with a new record created only from the information in the " & _
            "data file."
        Me.optReplace.UseVisualStyleBackColor = False
        Me.optReplace.Visible = False
        '
        'UltraExplorerBarContainerControl9
        '
        Me.UltraExplorerBarContainerControl9.Controls.Add(Me.txtNumRecordsToImport)
        Me.UltraExplorerBarContainerControl9.Controls.Add(Me.optImportFirstXXRecords)
        Me.UltraExplorerBarContainerControl9.Controls.Add(Me.optImportAll)
        Me.UltraExplorerBarContainerControl9.Location = New System.Drawing.Point(28, 176)
        Me.UltraExplorerBarContainerControl9.Name = "UltraExplorerBarContainerControl9"
        Me.UltraExplorerBarContainerControl9.Size = New System.Drawing.Size(619, 52)
        Me.UltraExplorerBarContainerControl9.TabIndex = 0
        '
        'txtNumRecordsToImport
        '
        Me.txtNumRecordsToImport.Location = New System.Drawing.Point(140, 25)
        Me.txtNumRecordsToImport.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        Me.txtNumRecordsToImport.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtNumRecordsToImport.Name = "txtNumRecordsToImport"
        Me.txtNumRecordsToImport.Size = New System.Drawing.Size(53, 20)
        Me.txtNumRecordsToImport.TabIndex = 2
        Me.txtNumRecordsToImport.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'optImportFirstXXRecords
        '
        Me.optImportFirstXXRecords.AutoSize = True
        Me.optImportFirstXXRecords.BackColor = System.Drawing.Color.Transparent
        Me.optImportFirstXXRecords.Location = New System.Drawing.Point(0, 25)
        Me.optImportFirstXXRecords.Name = "optImportFirstXXRecords"
        Me.optImportFirstXXRecords.Size = New System.Drawing.Size(136, 17)
        Me.optImportFirstXXRecords.TabIndex = 1
        Me.optImportFirstXXRecords.Text = "Import First XX Records"
        Me.optImportFirstXXRecords.UseVisualStyleBackColor = False
        '
        'optImportAll
        '
        Me.optImportAll.AutoSize = True
        Me.optImportAll.BackColor = System.Drawing.Color.Transparent
        Me.optImportAll.Checked = True
        Me.optImportAll.Location = New System.Drawing.Point(0, 2)
        Me.optImportAll.Name = "optImportAll"
        Me.optImportAll.Size = New System.Drawing.Size(111, 17)
        Me.optImportAll.TabIndex = 0
        Me.optImportAll.TabStop = True
        Me.optImportAll.Text = "Import All Records"
        Me.optImportAll.UseVisualStyleBackColor = False
        '
        'UltraExplorerBarContainerControl14
        '
        Me.UltraExplorerBarContainerControl14.Controls.Add(Me.Label12)
        Me.UltraExplorerBarContainerControl14.Controls.Add(Me.btnSaveMap)
        Me.UltraExplorerBarContainerControl14.Location = New System.Drawing.Point(28, 285)
        Me.UltraExplorerBarContainerControl14.Name = "UltraExplorerBarContainerControl14"
        Me.UltraExplorerBarContainerControl14.Size = New System.Drawing.Size(619, 48)
        Me.UltraExplorerBarContainerControl14.TabIndex = 3
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Location = New System.Drawing.Point(-2, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(357, 13)
        Me.Label12.TabIndex = 7
        Me.Label12.Text = "You can choose to save your matching and field mapping settings to a file."
        '
        'btnSaveMap
        '
        Me.btnSaveMap.Location = New System.Drawing.Point(0, 16)
        Me.btnSaveMap.Name = "btnSaveMap"
        Me.btnSaveMap.Size = New System.Drawing.Size(75, 23)
        Me.btnSaveMap.TabIndex = 6
        Me.btnSaveMap.Text = "Save Map"
        Me.btnSaveMap.UseVisualStyleBackColor = True
        '
        'UltraExplorerBarContainerControl12
        '
        Me.UltraExplorerBarContainerControl12.Controls.Add(Me.Label11)
        Me.UltraExplorerBarContainerControl12.Location = New System.Drawing.Point(28, 390)
        Me.UltraExplorerBarContainerControl12.Name = "UltraExplorerBarContainerControl12"
        Me.UltraExplorerBarContainerControl12.Size = New System.Drawing.Size(619, 21)
        Me.UltraExplorerBarContainerControl12.TabIndex = 2
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Location = New System.Drawing.Point(7, 4)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(176, 13)
        Me.Label11.TabIndex = 0
        Me.Label11.Text = "Press Finish to begin importing data."
        '
        'tabStart
        '
        Me.tabStart.Controls.Add(Me.UltraExplorerBar4)
        Me.tabStart.Location = New System.Drawing.Point(-10000, -10000)
        Me.tabStart.Name = "tabStart"
        Me.tabStart.Size = New System.Drawing.Size(685, 434)
        '
        'UltraExplorerBar4
        '
        Me.UltraExplorerBar4.Controls.Add(Me.UltraExplorerBarContainerControl8)
        Me.UltraExplorerBar4.Dock = System.Windows.Forms.DockStyle.Fill
        UltraExplorerBarGroup4.Container = Me.UltraExplorerBarContainerControl8
        UltraExplorerBarGroup4.Settings.ContainerHeight = 93
        UltraExplorerBarGroup4.Text = "Welcome"
        Me.UltraExplorerBar4.Groups.AddRange(New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup() {UltraExplorerBarGroup4})
        Me.UltraExplorerBar4.GroupSettings.Style = CType(6, Infragistics.Win.UltraWinExplorerBar.GroupStyle)
        Me.UltraExplorerBar4.Location = New System.Drawing.Point(0, 0)
        Me.UltraExplorerBar4.Name = "UltraExplorerBar4"
        Me.UltraExplorerBar4.Size = New System.Drawing.Size(685, 434)
        Me.UltraExplorerBar4.TabIndex = 7
        Me.UltraExplorerBar4.UseOsThemes = Infragistics.Win.DefaultableBoolean.[True]
        '
        'tabSelectDataSource
        '
        Me.tabSelectDataSource.Controls.Add(Me.UltraExplorerBar1)
        Me.tabSelectDataSource.Location = New System.Drawing.Point(-10000, -10000)
        Me.tabSelectDataSource.Name = "tabSelectDataSource"
        Me.tabSelectDataSource.Size = New System.Drawing.Size(685, 434)
        '
        'UltraExplorerBar1
        '
        Me.UltraExplorerBar1.Controls.Add(Me.UltraExplorerBarContainerControl1)
        Me.UltraExplorerBar1.Controls.Add(Me.UltraExplorerBarContainerControl15)
        Me.UltraExplorerBar1.Dock = System.Windows.Forms.DockStyle.Fill
        UltraExplorerBarGroup1.Container = Me.UltraExplorerBarContainerControl1
        UltraExplorerBarGroup1.Settings.ContainerHeight = 158
        UltraExplorerBarGroup1.Text = "Data Source"
        UltraExplorerBarGroup18.Container = Me.UltraExplorerBarContainerControl15
        UltraExplorerBarGroup18.Expanded = False
        UltraExplorerBarGroup18.Settings.ContainerHeight = 260
        UltraExplorerBarGroup18.Text = "Preview"
        Me.UltraExplorerBar1.Groups.AddRange(New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup() {UltraExplorerBarGroup1, UltraExplorerBarGroup18})
        Me.UltraExplorerBar1.GroupSettings.Style = CType(6, Infragistics.Win.UltraWinExplorerBar.GroupStyle)
        Me.UltraExplorerBar1.Location = New System.Drawing.Point(0, 0)
        Me.UltraExplorerBar1.Name = "UltraExplorerBar1"
        Me.UltraExplorerBar1.Size = New System.Drawing.Size(685, 434)
        Me.UltraExplorerBar1.TabIndex = 4
        Me.UltraExplorerBar1.UseOsThemes = Infragistics.Win.DefaultableBoolean.[True]
        '
        'tabSelectEntity
        '
        Me.tabSelectEntity.Controls.Add(Me.UltraExplorerBar2)
        Me.tabSelectEntity.Location = New System.Drawing.Point(0, 0)
        Me.tabSelectEntity.Name = "tabSelectEntity"
        Me.tabSelectEntity.Size = New System.Drawing.Size(685, 434)
        '
        'UltraExplorerBar2
        '
        Me.UltraExplorerBar2.Controls.Add(Me.UltraExplorerBarContainerControl2)
        Me.UltraExplorerBar2.Controls.Add(Me.UltraExplorerBarContainerControl13)
        Me.UltraExplorerBar2.Controls.Add(Me.UltraExplorerBarContainerControl16)
        Me.UltraExplorerBar2.Dock = System.Windows.Forms.DockStyle.Fill
        UltraExplorerBarGroup25.Container = Me.UltraExplorerBarContainerControl13
        UltraExplorerBarGroup25.Settings.ContainerHeight = 78
        UltraExplorerBarGroup25.Text = "New/Load Data Map"
        UltraExplorerBarGroup2.Container = Me.UltraExplorerBarContainerControl2
        UltraExplorerBarGroup2.Key = "SubEntity"
        UltraExplorerBarGroup2.Settings.ContainerHeight = 70
        UltraExplorerBarGroup2.Text = "Sub-Entity"
        UltraExplorerBarGroup3.Container = Me.UltraExplorerBarContainerControl16
        UltraExplorerBarGroup3.Settings.ContainerHeight = 45
        UltraExplorerBarGroup3.Text = "Confirm"
        Me.UltraExplorerBar2.Groups.AddRange(New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup() {UltraExplorerBarGroup25, UltraExplorerBarGroup2, UltraExplorerBarGroup3})
        Me.UltraExplorerBar2.GroupSettings.Style = CType(6, Infragistics.Win.UltraWinExplorerBar.GroupStyle)
        Me.UltraExplorerBar2.Location = New System.Drawing.Point(0, 0)
        Me.UltraExplorerBar2.Name = "UltraExplorerBar2"
        Me.UltraExplorerBar2.Size = New System.Drawing.Size(685, 434)
        Me.UltraExplorerBar2.TabIndex = 6
        Me.UltraExplorerBar2.UseOsThemes = Infragistics.Win.DefaultableBoolean.[True]
        '
        'tabMatch
        '
        Me.tabMatch.Controls.Add(Me.expParentMatching)
        Me.tabMatch.Controls.Add(Me.Panel2)
        Me.tabMatch.Location = New System.Drawing.Point(-10000, -10000)
        Me.tabMatch.Name = "tabMatch"
        Me.tabMatch.Size = New System.Drawing.Size(685, 434)
        '
        'expParentMatching
        '
        Me.expParentMatching.Controls.Add(Me.UltraExplorerBarContainerControl3)
        Me.expParentMatching.Controls.Add(Me.UltraExplorerBarContainerControl4)
        Me.expParentMatching.Controls.Add(Me.UltraExplorerBarContainerControl5)
        Me.expParentMatching.Controls.Add(Me.UltraExplorerBarContainerControl6)
        Me.expParentMatching.Controls.Add(Me.UltraExplorerBarContainerControl17)
        Me.expParentMatching.Dock = System.Windows.Forms.DockStyle.Fill
        UltraExplorerBarGroup6.Container = Me.UltraExplorerBarContainerControl3
        UltraExplorerBarGroup6.Settings.ContainerHeight = 29
        UltraExplorerBarGroup6.Text = "Description"
        UltraExplorerBarGroup7.Container = Me.UltraExplorerBarContainerControl4
        UltraExplorerBarGroup7.Key = "Contact"
        UltraExplorerBarGroup7.Settings.ContainerHeight = 99
        UltraExplorerBarGroup7.Text = "Contact Matching"
        UltraExplorerBarGroup8.Container = Me.UltraExplorerBarContainerControl5
        UltraExplorerBarGroup8.Key = "Company"
        UltraExplorerBarGroup8.Settings.ContainerHeight = 99
        UltraExplorerBarGroup8.Text = "Company Matching"
        UltraExplorerBarGroup9.Container = Me.UltraExplorerBarContainerControl6
        UltraExplorerBarGroup9.Key = "Group"
        UltraExplorerBarGroup9.Settings.ContainerHeight = 102
        UltraExplorerBarGroup9.Text = "Group Matching"
        UltraExplorerBarGroup10.Container = Me.UltraExplorerBarContainerControl17
        UltraExplorerBarGroup10.Key = "Opportunity"
        UltraExplorerBarGroup10.Settings.ContainerHeight = 103
        UltraExplorerBarGroup10.Text = "Opportunity Matching"
        Me.expParentMatching.Groups.AddRange(New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup() {UltraExplorerBarGroup6, UltraExplorerBarGroup7, UltraExplorerBarGroup8, UltraExplorerBarGroup9, UltraExplorerBarGroup10})
        Me.expParentMatching.GroupSettings.Style = CType(6, Infragistics.Win.UltraWinExplorerBar.GroupStyle)
        Me.expParentMatching.GroupSpacing = 0
        Me.expParentMatching.Location = New System.Drawing.Point(0, 0)
        Me.expParentMatching.Name = "expParentMatching"
        Me.expParentMatching.Size = New System.Drawing.Size(685, 401)
        Me.expParentMatching.TabIndex = 10
        Me.expParentMatching.UseOsThemes = Infragistics.Win.DefaultableBoolean.[True]
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.cboMatchOpportunityFields)
        Me.Panel2.Controls.Add(Me.cboMatchCompanyFields)
        Me.Panel2.Controls.Add(Me.cboMatchSourceFields)
        Me.Panel2.Controls.Add(Me.cboMatchContactFields)
        Me.Panel2.Controls.Add(Me.cboMatchGroupFields)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 401)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(685, 33)
        Me.Panel2.TabIndex = 11
        Me.Panel2.Visible = False
        '
        'tabDataMap
        '
        Me.tabDataMap.Controls.Add(Me.UltraExplorerBar3)
        Me.tabDataMap.Controls.Add(Me.Panel3)
        Me.tabDataMap.Location = New System.Drawing.Point(-10000, -10000)
        Me.tabDataMap.Name = "tabDataMap"
        Me.tabDataMap.Size = New System.Drawing.Size(685, 434)
        '
        'UltraExplorerBar3
        '
        Me.UltraExplorerBar3.Controls.Add(Me.UltraExplorerBarContainerControl7)
        Me.UltraExplorerBar3.Controls.Add(Me.UltraExplorerBarContainerControl11)
        Me.UltraExplorerBar3.Dock = System.Windows.Forms.DockStyle.Fill
        UltraExplorerBarGroup5.Container = Me.UltraExplorerBarContainerControl11
        UltraExplorerBarGroup5.Settings.ContainerHeight = 45
        UltraExplorerBarGroup5.Text = "Description"
        UltraExplorerBarGroup19.Container = Me.UltraExplorerBarContainerControl7
        UltraExplorerBarGroup19.Settings.ContainerHeight = 230
        UltraExplorerBarGroup19.Text = "Data Map"
        Me.UltraExplorerBar3.Groups.AddRange(New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup() {UltraExplorerBarGroup5, UltraExplorerBarGroup19})
        Me.UltraExplorerBar3.GroupSettings.Style = CType(6, Infragistics.Win.UltraWinExplorerBar.GroupStyle)
        Me.UltraExplorerBar3.Location = New System.Drawing.Point(0, 0)
        Me.UltraExplorerBar3.Name = "UltraExplorerBar3"
        Me.UltraExplorerBar3.Size = New System.Drawing.Size(685, 404)
        Me.UltraExplorerBar3.TabIndex = 7
        Me.UltraExplorerBar3.UseOsThemes = Infragistics.Win.DefaultableBoolean.[True]
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.cboMapFieldDescriptors)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel3.Location = New System.Drawing.Point(0, 404)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(685, 30)
        Me.Panel3.TabIndex = 8
        Me.Panel3.Visible = False
        '
        'UltraTabPageControl5
        '
        Me.UltraTabPageControl5.Controls.Add(Me.UltraExplorerBar5)
        Me.UltraTabPageControl5.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl5.Name = "UltraTabPageControl5"
        Me.UltraTabPageControl5.Size = New System.Drawing.Size(685, 434)
        '
        'UltraExplorerBar5
        '
        Me.UltraExplorerBar5.Controls.Add(Me.UltraExplorerBarContainerControl9)
        Me.UltraExplorerBar5.Controls.Add(Me.UltraExplorerBarContainerControl10)
        Me.UltraExplorerBar5.Controls.Add(Me.UltraExplorerBarContainerControl12)
        Me.UltraExplorerBar5.Controls.Add(Me.UltraExplorerBarContainerControl14)
        Me.UltraExplorerBar5.Dock = System.Windows.Forms.DockStyle.Fill
        UltraExplorerBarGroup20.Container = Me.UltraExplorerBarContainerControl10
        UltraExplorerBarGroup20.Settings.ContainerHeight = 72
        UltraExplorerBarGroup20.Text = "Duplicate Options"
        UltraExplorerBarGroup21.Container = Me.UltraExplorerBarContainerControl9
        UltraExplorerBarGroup21.Settings.ContainerHeight = 52
        UltraExplorerBarGroup21.Text = "How many records to import?"
        UltraExplorerBarGroup22.Container = Me.UltraExplorerBarContainerControl14
        UltraExplorerBarGroup22.Settings.ContainerHeight = 48
        UltraExplorerBarGroup22.Text = "Save Data Map"
        UltraExplorerBarGroup23.Container = Me.UltraExplorerBarContainerControl12
        UltraExplorerBarGroup23.Settings.ContainerHeight = 21
        UltraExplorerBarGroup23.Text = "Finish"
        Me.UltraExplorerBar5.Groups.AddRange(New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup() {UltraExplorerBarGroup20, UltraExplorerBarGroup21, UltraExplorerBarGroup22, UltraExplorerBarGroup23})
        Me.UltraExplorerBar5.GroupSettings.Style = CType(6, Infragistics.Win.UltraWinExplorerBar.GroupStyle)
        Me.UltraExplorerBar5.Location = New System.Drawing.Point(0, 0)
        Me.UltraExplorerBar5.Name = "UltraExplorerBar5"
        Me.UltraExplorerBar5.Size = New System.Drawing.Size(685, 434)
        Me.UltraExplorerBar5.TabIndex = 8
        Me.UltraExplorerBar5.UseOsThemes = Infragistics.Win.DefaultableBoolean.[True]
        '
        'DataMapItemBindingSource
        '
        Me.DataMapItemBindingSource.DataSource = GetType(ImportHelper.DataMapItem)
        '
        'tabMain
        '
        Me.tabMain.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.tabMain.Controls.Add(Me.tabStart)
        Me.tabMain.Controls.Add(Me.tabSelectDataSource)
        Me.tabMain.Controls.Add(Me.tabSelectEntity)
        Me.tabMain.Controls.Add(Me.tabDataMap)
        Me.tabMain.Controls.Add(Me.tabMatch)
        Me.tabMain.Controls.Add(Me.UltraTabPageControl5)
        Me.tabMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabMain.Location = New System.Drawing.Point(0, 36)
        Me.tabMain.Name = "tabMain"
        Me.tabMain.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Me.tabMain.Size = New System.Drawing.Size(685, 434)
        Me.tabMain.Style = CType(8, Infragistics.Win.UltraWinTabControl.UltraTabControlStyle)
        Me.tabMain.TabIndex = 3
        UltraTab11.Key = "Start"
        UltraTab11.TabPage = Me.tabStart
        UltraTab11.Text = "Start"
        UltraTab1.Key = "DataSource"
        UltraTab1.TabPage = Me.tabSelectDataSource
        UltraTab1.Text = "DataSource"
        UltraTab2.Key = "Entity"
        UltraTab2.TabPage = Me.tabSelectEntity
        UltraTab2.Text = "Entity"
        UltraTab4.Key = "Match"
        UltraTab4.TabPage = Me.tabMatch
        UltraTab4.Text = "Match"
        UltraTab3.Key = "DataMap"
        UltraTab3.TabPage = Me.tabDataMap
        UltraTab3.Text = "DataMap"
        UltraTab5.Key = "Final"
        UltraTab5.TabPage = Me.UltraTabPageControl5
        UltraTab5.Text = "Final"
        Me.tabMain.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab11, UltraTab1, UltraTab2, UltraTab4, UltraTab3, UltraTab5})
        '
        'UltraTabSharedControlsPage1
        '
        Me.UltraTabSharedControlsPage1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.UltraTabSharedControlsPage1.Size = New System.Drawing.Size(685, 434)
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel1.Controls.Add(Me.btnClose)
        Me.Panel1.Controls.Add(Me.btnPrevious)
        Me.Panel1.Controls.Add(Me.btnNext)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 470)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(685, 30)
        Me.Panel1.TabIndex = 4
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(429, 3)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "&Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnPrevious
        '
        Me.btnPrevious.Enabled = False
        Me.btnPrevious.Location = New System.Drawing.Point(519, 3)
        Me.btnPrevious.Name = "btnPrevious"
        Me.btnPrevious.Size = New System.Drawing.Size(75, 23)
        Me.btnPrevious.TabIndex = 1
        Me.btnPrevious.Text = "<< &Previous"
        Me.btnPrevious.UseVisualStyleBackColor = True
        '
        'btnNext
        '
        Me.btnNext.Location = New System.Drawing.Point(606, 3)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(75, 23)
        Me.btnNext.TabIndex = 0
        Me.btnNext.Text = "&Next >>"
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'ImportData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(685, 525)
        Me.Controls.Add(Me.tabMain)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ImportData"
        Me.ShowCancelButton = True
        Me.ShowOKButton = True
        Me.Text = "Import"
        Me.Title = "Import"
        Me.Controls.SetChildIndex(Me.pnlFooter, 0)
        Me.Controls.SetChildIndex(Me.Panel1, 0)
        Me.Controls.SetChildIndex(Me.tabMain, 0)
        CType(Me.cboMatchSourceFields, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboMatchContactFields, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboMatchCompanyFields, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboMatchGroupFields, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboMatchOpportunityFields, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboMapFieldDescriptors, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraExplorerBarContainerControl8.ResumeLayout(False)
        Me.UltraExplorerBarContainerControl8.PerformLayout()
        Me.UltraExplorerBarContainerControl1.ResumeLayout(False)
        Me.UltraExplorerBarContainerControl1.PerformLayout()
        Me.UltraExplorerBarContainerControl15.ResumeLayout(False)
        Me.UltraExplorerBarContainerControl15.PerformLayout()
        CType(Me.grdPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraExplorerBarContainerControl13.ResumeLayout(False)
        Me.UltraExplorerBarContainerControl13.PerformLayout()
        Me.UltraExplorerBarContainerControl2.ResumeLayout(False)
        Me.UltraExplorerBarContainerControl2.PerformLayout()
        Me.UltraExplorerBarContainerControl16.ResumeLayout(False)
        Me.UltraExplorerBarContainerControl3.ResumeLayout(False)
        Me.UltraExplorerBarContainerControl4.ResumeLayout(False)
        CType(Me.GridContactMatch, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataMapItemBindingSource1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraExplorerBarContainerControl5.ResumeLayout(False)
        CType(Me.gridCompanyMatch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraExplorerBarContainerControl6.ResumeLayout(False)
        CType(Me.gridGroupMatch, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataMapItemBindingSource2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraExplorerBarContainerControl17.ResumeLayout(False)
        CType(Me.gridOpportunityMatch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraExplorerBarContainerControl11.ResumeLayout(False)
        Me.UltraExplorerBarContainerControl7.ResumeLayout(False)
        CType(Me.gridMap, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraExplorerBarContainerControl10.ResumeLayout(False)
        Me.UltraExplorerBarContainerControl10.PerformLayout()
        Me.UltraExplorerBarContainerControl9.ResumeLayout(False)
        Me.UltraExplorerBarContainerControl9.PerformLayout()
        CType(Me.txtNumRecordsToImport, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraExplorerBarContainerControl14.ResumeLayout(False)
        Me.UltraExplorerBarContainerControl14.PerformLayout()
        Me.UltraExplorerBarContainerControl12.ResumeLayout(False)
        Me.UltraExplorerBarContainerControl12.PerformLayout()
        Me.tabStart.ResumeLayout(False)
        CType(Me.UltraExplorerBar4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraExplorerBar4.ResumeLayout(False)
        Me.tabSelectDataSource.ResumeLayout(False)
        CType(Me.UltraExplorerBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraExplorerBar1.ResumeLayout(False)
        Me.tabSelectEntity.ResumeLayout(False)
        CType(Me.UltraExplorerBar2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraExplorerBar2.ResumeLayout(False)
        Me.tabMatch.ResumeLayout(False)
        CType(Me.expParentMatching, System.ComponentModel.ISupportInitialize).EndInit()
        Me.expParentMatching.ResumeLayout(False)
        Me.expParentMatching.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.tabDataMap.ResumeLayout(False)
        CType(Me.UltraExplorerBar3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraExplorerBar3.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.UltraTabPageControl5.ResumeLayout(False)
        CType(Me.UltraExplorerBar5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraExplorerBar5.ResumeLayout(False)
        CType(Me.DataMapItemBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tabMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabMain.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
