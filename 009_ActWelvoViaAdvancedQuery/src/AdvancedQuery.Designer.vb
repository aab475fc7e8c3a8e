<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdvancedQuery
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraGridBand1 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("QueryItem", -1)
        Dim UltraGridColumn1 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Index")
        Dim UltraGridColumn2 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Table")
        Dim UltraGridColumn3 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Field")
        Dim UltraGridColumn4 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Operator")
        Dim UltraGridColumn5 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Value")
        Dim UltraGridColumn6 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("NextOperation")
        Dim UltraGridColumn7 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("LParenthesis")
        Dim UltraGridColumn8 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("RParenthesis")
        Dim UltraGridColumn9 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Not")
        Dim UltraGridColumn10 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("SQL")
        Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance16 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance15 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AdvancedQuery))
        Me.cboTables = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.cboFields = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.cboOperators = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.cboValues = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.cboNextOperation = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.grdResults = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.grdQuery = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.mnuRightClick = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuDeleteRow = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuMoveUp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMoveDown = New System.Windows.Forms.ToolStripMenuItem()
        Me.QueryLineBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.picExpandDownArrow = New System.Windows.Forms.PictureBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtQueryDescription = New System.Windows.Forms.TextBox()
        Me.btnEditBaseQuery = New System.Windows.Forms.Button()
        Me.cboQueries = New System.Windows.Forms.ComboBox()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.btnLoad = New System.Windows.Forms.ToolStripButton()
        Me.btnSave = New System.Windows.Forms.ToolStripButton()
        Me.btnPreview = New System.Windows.Forms.ToolStripButton()
        Me.btnShowSQL = New System.Windows.Forms.ToolStripButton()
        Me.btnInfo = New System.Windows.Forms.ToolStripButton()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.picAnimation = New System.Windows.Forms.PictureBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.txtSQL = New System.Windows.Forms.RichTextBox()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.txtQueryPlainText = New System.Windows.Forms.TextBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel3 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblNumRecords = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.btnPreview2 = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.GetDataBackgroundWorker = New System.ComponentModel.BackgroundWorker()
        Me.AnimateTimer = New System.Windows.Forms.Timer(Me.components)
        CType(Me.cboTables, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboFields, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboOperators, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboValues, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboNextOperation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdResults, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdQuery, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuRightClick.SuspendLayout()
        CType(Me.QueryLineBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.picExpandDownArrow, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me.Panel4.SuspendLayout()
        CType(Me.picAnimation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.SuspendLayout()
        '
        'cboTables
        '
        Me.cboTables.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList
        Me.cboTables.LimitToList = True
        Me.cboTables.Location = New System.Drawing.Point(16, 0)
        Me.cboTables.Name = "cboTables"
        Me.cboTables.Size = New System.Drawing.Size(144, 21)
        Me.cboTables.SortStyle = Infragistics.Win.ValueListSortStyle.Ascending
        Me.cboTables.SyncWithCurrencyManager = False
        Me.cboTables.TabIndex = 11
        Me.cboTables.Visible = False
        '
        'cboFields
        '
        Me.cboFields.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList
        Me.cboFields.LimitToList = True
        Me.cboFields.Location = New System.Drawing.Point(187, 0)
        Me.cboFields.Name = "cboFields"
        Me.cboFields.Size = New System.Drawing.Size(144, 21)
        Me.cboFields.SortStyle = Infragistics.Win.ValueListSortStyle.Ascending
        Me.cboFields.SyncWithCurrencyManager = False
        Me.cboFields.TabIndex = 12
        Me.cboFields.Visible = False
        '
        'cboOperators
        '
        Me.cboOperators.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList
        Me.cboOperators.LimitToList = True
        Me.cboOperators.Location = New System.Drawing.Point(338, 0)
        Me.cboOperators.Name = "cboOperators"
        Me.cboOperators.Size = New System.Drawing.Size(144, 21)
        Me.cboOperators.SortStyle = Infragistics.Win.ValueListSortStyle.Ascending
        Me.cboOperators.SyncWithCurrencyManager = False
        Me.cboOperators.TabIndex = 13
        Me.cboOperators.Visible = False
        '
        'cboValues
        '
        Me.cboValues.Location = New System.Drawing.Point(565, 0)
        Me.cboValues.Name = "cboValues"
        Me.cboValues.Size = New System.Drawing.Size(144, 21)
        Me.cboValues.SortStyle = Infragistics.Win.ValueListSortStyle.Ascending
        Me.cboValues.SyncWithCurrencyManager = False
        Me.cboValues.TabIndex = 14
        Me.cboValues.Text = "UltraComboEditor1"
        Me.cboValues.Visible = False
        '
        'cboNextOperation
        '
        Me.cboNextOperation.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList
        Me.cboNextOperation.LimitToList = True
        Me.cboNextOperation.Location = New System.Drawing.Point(488, 0)
        Me.cboNextOperation.Name = "cboNextOperation"
        Me.cboNextOperation.Size = New System.Drawing.Size(71, 21)
        Me.cboNextOperation.SortStyle = Infragistics.Win.ValueListSortStyle.Ascending
        Me.cboNextOperation.SyncWithCurrencyManager = False
        Me.cboNextOperation.TabIndex = 15
        Me.cboNextOperation.Visible = False
        '
        'grdResults
        '
        Appearance3.BackColor = System.Drawing.Color.White
        Me.grdResults.DisplayLayout.Appearance = Appearance3
        Me.grdResults.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No
        Me.grdResults.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed
        Me.grdResults.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False
        Me.grdResults.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False
        Me.grdResults.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
        Me.grdResults.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle
        Me.grdResults.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.grdResults.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdResults.Location = New System.Drawing.Point(0, 0)
        Me.grdResults.Name = "grdResults"
        Me.grdResults.Size = New System.Drawing.Size(758, 112)
        Me.grdResults.TabIndex = 9
        '
        'grdQuery
        '
        Me.grdQuery.ContextMenuStrip = Me.mnuRightClick
        Me.grdQuery.DataSource = Me.QueryLineBindingSource
        Appearance11.BackColor = System.Drawing.Color.White
        Me.grdQuery.DisplayLayout.Appearance = Appearance11
        UltraGridColumn1.Header.VisiblePosition = 0
        UltraGridColumn1.Hidden = True
        UltraGridColumn1.Width = 35
        UltraGridColumn2.EditorControl = Me.cboTables
        UltraGridColumn2.Header.VisiblePosition = 1
        UltraGridColumn2.Width = 127
        UltraGridColumn3.EditorControl = Me.cboFields
        UltraGridColumn3.Header.VisiblePosition = 3
        UltraGridColumn3.Width = 159
        UltraGridColumn4.EditorControl = Me.cboOperators
        UltraGridColumn4.Header.VisiblePosition = 5
        UltraGridColumn4.Width = 148
        UltraGridColumn5.EditorControl = Me.cboValues
        UltraGridColumn5.Header.VisiblePosition = 6
        UltraGridColumn5.Nullable = Infragistics.Win.UltraWinGrid.Nullable.EmptyString
        UltraGridColumn5.Width = 169
        UltraGridColumn6.EditorControl = Me.cboNextOperation
        UltraGridColumn6.Header.Caption = "And/Or"
        UltraGridColumn6.Header.VisiblePosition = 8
        UltraGridColumn6.Width = 56
        UltraGridColumn7.Header.Caption = "("
        UltraGridColumn7.Header.VisiblePosition = 4
        UltraGridColumn7.Nullable = Infragistics.Win.UltraWinGrid.Nullable.EmptyString
        UltraGridColumn7.Width = 23
        UltraGridColumn8.Header.Caption = ")"
        UltraGridColumn8.Header.VisiblePosition = 7
        UltraGridColumn8.Nullable = Infragistics.Win.UltraWinGrid.Nullable.EmptyString
        UltraGridColumn8.Width = 23
        UltraGridColumn9.Header.VisiblePosition = 2
        UltraGridColumn10.Header.VisiblePosition = 9
        UltraGridColumn10.Hidden = True
        UltraGridColumn10.Width = 200
        UltraGridBand1.Columns.AddRange(New Object() {UltraGridColumn1, UltraGridColumn2, UltraGridColumn3, UltraGridColumn4, UltraGridColumn5, UltraGridColumn6, UltraGridColumn7, UltraGridColumn8, UltraGridColumn9, UltraGridColumn10})
        Me.grdQuery.DisplayLayout.BandsSerializer.Add(UltraGridBand1)
        Appearance14.BackColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.grdQuery.DisplayLayout.Override.ActiveRowAppearance = Appearance14
        Me.grdQuery.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.FixedAddRowOnBottom
        Me.grdQuery.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed
        Me.grdQuery.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed
        Me.grdQuery.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.True
        Me.grdQuery.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.[Select]
        Appearance16.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.grdQuery.DisplayLayout.Override.HotTrackCellAppearance = Appearance16
        Appearance15.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.grdQuery.DisplayLayout.Override.HotTrackRowAppearance = Appearance15
        Me.grdQuery.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdQuery.Enabled = False
        Me.grdQuery.Location = New System.Drawing.Point(0, 0)
        Me.grdQuery.Name = "grdQuery"
        Me.grdQuery.Size = New System.Drawing.Size(760, 217)
        Me.grdQuery.TabIndex = 16
        '
        'mnuRightClick
        '
        Me.mnuRightClick.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDeleteRow, Me.ToolStripMenuItem1, Me.mnuMoveUp, Me.mnuMoveDown})
        Me.mnuRightClick.Name = "mnuRightClick"
        Me.mnuRightClick.Size = New System.Drawing.Size(139, 76)
        '
        'mnuDeleteRow
        '
        Me.mnuDeleteRow.Name = "mnuDeleteRow"
        Me.mnuDeleteRow.Size = New System.Drawing.Size(138, 22)
        Me.mnuDeleteRow.Text = "Delete Row"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(135, 6)
        '
        'mnuMoveUp
        '
        Me.mnuMoveUp.Name = "mnuMoveUp"
        Me.mnuMoveUp.Size = New System.Drawing.Size(138, 22)
        Me.mnuMoveUp.Text = "Move &Up"
        '
        'mnuMoveDown
        '
        Me.mnuMoveDown.Name = "mnuMoveDown"
        Me.mnuMoveDown.Size = New System.Drawing.Size(138, 22)
        Me.mnuMoveDown.Text = "Move &Down"
        '
        'QueryLineBindingSource
        '
        Me.QueryLineBindingSource.DataSource = GetType(Act.WelvoVia.QueryFramework.QueryItemsList)
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.Controls.Add(Me.picExpandDownArrow)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.txtQueryDescription)
        Me.Panel1.Controls.Add(Me.btnEditBaseQuery)
        Me.Panel1.Controls.Add(Me.cboQueries)
        Me.Panel1.Controls.Add(Me.ToolStrip1)
        Me.Panel1.Controls.Add(Me.Panel4)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(760, 89)
        Me.Panel1.TabIndex = 17
        '
        'picExpandDownArrow
        '
        Me.picExpandDownArrow.Image = My.Resources.ExpandDownArrow
        Me.picExpandDownArrow.Location = New System.Drawing.Point(673, 60)
        Me.picExpandDownArrow.Name = "picExpandDownArrow"
        Me.picExpandDownArrow.Size = New System.Drawing.Size(15, 12)
        Me.picExpandDownArrow.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picExpandDownArrow.TabIndex = 32
        Me.picExpandDownArrow.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 65)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(35, 13)
        Me.Label2.TabIndex = 31
        Me.Label2.Text = "Query"
        '
        'txtQueryDescription
        '
        Me.txtQueryDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtQueryDescription.BackColor = System.Drawing.Color.White
        Me.txtQueryDescription.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtQueryDescription.Cursor = System.Windows.Forms.Cursors.Default
        Me.txtQueryDescription.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtQueryDescription.Location = New System.Drawing.Point(280, 3)
        Me.txtQueryDescription.Multiline = True
        Me.txtQueryDescription.Name = "txtQueryDescription"
        Me.txtQueryDescription.ReadOnly = True
        Me.txtQueryDescription.Size = New System.Drawing.Size(409, 55)
        Me.txtQueryDescription.TabIndex = 30
        Me.txtQueryDescription.Text = "One" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Two" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Three" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Four" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Five" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Six"
        '
        'btnEditBaseQuery
        '
        Me.btnEditBaseQuery.Location = New System.Drawing.Point(450, 60)
        Me.btnEditBaseQuery.Name = "btnEditBaseQuery"
        Me.btnEditBaseQuery.Size = New System.Drawing.Size(24, 23)
        Me.btnEditBaseQuery.TabIndex = 25
        Me.btnEditBaseQuery.Text = "..."
        Me.btnEditBaseQuery.UseVisualStyleBackColor = True
        '
        'cboQueries
        '
        Me.cboQueries.DropDownHeight = 200
        Me.cboQueries.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboQueries.DropDownWidth = 400
        Me.cboQueries.FormattingEnabled = True
        Me.cboQueries.IntegralHeight = False
        Me.cboQueries.Location = New System.Drawing.Point(44, 62)
        Me.cboQueries.Name = "cboQueries"
        Me.cboQueries.Size = New System.Drawing.Size(400, 21)
        Me.cboQueries.Sorted = True
        Me.cboQueries.TabIndex = 21
        '
        'ToolStrip1
        '
        Me.ToolStrip1.AllowMerge = False
        Me.ToolStrip1.AutoSize = False
        Me.ToolStrip1.BackColor = System.Drawing.Color.White
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnLoad, Me.btnSave, Me.btnPreview, Me.btnShowSQL, Me.btnInfo})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStrip1.Size = New System.Drawing.Size(277, 58)
        Me.ToolStrip1.TabIndex = 19
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'btnLoad
        '
        Me.btnLoad.AutoSize = False
        Me.btnLoad.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnLoad.Image = My.Resources.Open
        Me.btnLoad.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnLoad.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnLoad.Name = "btnLoad"
        Me.btnLoad.Size = New System.Drawing.Size(64, 64)
        Me.btnLoad.Text = "ToolStripButton1"
        Me.btnLoad.ToolTipText = "Open a Saved Query"
        '
        'btnSave
        '
        Me.btnSave.AutoSize = False
        Me.btnSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnSave.Enabled = False
        Me.btnSave.Image = My.Resources.Save
        Me.btnSave.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(64, 64)
        Me.btnSave.Text = "ToolStripButton1"
        Me.btnSave.ToolTipText = "Save Your Query"
        '
        'btnPreview
        '
        Me.btnPreview.AutoSize = False
        Me.btnPreview.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnPreview.Enabled = False
        Me.btnPreview.Image = My.Resources.Run
        Me.btnPreview.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnPreview.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnPreview.Name = "btnPreview"
        Me.btnPreview.Size = New System.Drawing.Size(64, 64)
        Me.btnPreview.Text = "ToolStripButton1"
        Me.btnPreview.ToolTipText = "Run Query"
        '
        'btnShowSQL
        '
        Me.btnShowSQL.AutoSize = False
        Me.btnShowSQL.CheckOnClick = True
        Me.btnShowSQL.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnShowSQL.Enabled = False
        Me.btnShowSQL.Image = My.Resources.SQL
        Me.btnShowSQL.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnShowSQL.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnShowSQL.Name = "btnShowSQL"
        Me.btnShowSQL.Size = New System.Drawing.Size(64, 64)
        Me.btnShowSQL.Text = "ToolStripButton1"
        Me.btnShowSQL.ToolTipText = "Show SQL"
        '
        'btnInfo
        '
        Me.btnInfo.AutoSize = False
        Me.btnInfo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnInfo.Image = My.Resources.Info
        Me.btnInfo.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnInfo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnInfo.Name = "btnInfo"
        Me.btnInfo.Size = New System.Drawing.Size(64, 64)
        Me.btnInfo.Text = "Info"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.picAnimation)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel4.Location = New System.Drawing.Point(694, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(66, 89)
        Me.Panel4.TabIndex = 29
        '
        'picAnimation
        '
        Me.picAnimation.BackColor = System.Drawing.Color.Transparent
        Me.picAnimation.Dock = System.Windows.Forms.DockStyle.Right
        Me.picAnimation.Image = My.Resources.Network64
        Me.picAnimation.Location = New System.Drawing.Point(0, 0)
        Me.picAnimation.Name = "picAnimation"
        Me.picAnimation.Size = New System.Drawing.Size(66, 89)
        Me.picAnimation.TabIndex = 27
        Me.picAnimation.TabStop = False
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.SplitContainer2)
        Me.Panel2.Controls.Add(Me.Panel3)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(760, 141)
        Me.Panel2.TabIndex = 18
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 27)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.grdResults)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.txtSQL)
        Me.SplitContainer2.Panel2Collapsed = True
        Me.SplitContainer2.Size = New System.Drawing.Size(758, 112)
        Me.SplitContainer2.SplitterDistance = 400
        Me.SplitContainer2.TabIndex = 13
        '
        'txtSQL
        '
        Me.txtSQL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtSQL.Location = New System.Drawing.Point(0, 0)
        Me.txtSQL.Name = "txtSQL"
        Me.txtSQL.ReadOnly = True
        Me.txtSQL.Size = New System.Drawing.Size(96, 100)
        Me.txtSQL.TabIndex = 12
        Me.txtSQL.Text = ""
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.White
        Me.Panel3.Controls.Add(Me.Label1)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(758, 27)
        Me.Panel3.TabIndex = 10
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(758, 27)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Preview Results"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 89)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.grdQuery)
        Me.SplitContainer1.Panel1.Controls.Add(Me.txtQueryPlainText)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel2)
        Me.SplitContainer1.Size = New System.Drawing.Size(760, 382)
        Me.SplitContainer1.SplitterDistance = 237
        Me.SplitContainer1.TabIndex = 20
        '
        'txtQueryPlainText
        '
        Me.txtQueryPlainText.BackColor = System.Drawing.Color.White
        Me.txtQueryPlainText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtQueryPlainText.Cursor = System.Windows.Forms.Cursors.Default
        Me.txtQueryPlainText.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.txtQueryPlainText.Location = New System.Drawing.Point(0, 217)
        Me.txtQueryPlainText.Multiline = True
        Me.txtQueryPlainText.Name = "txtQueryPlainText"
        Me.txtQueryPlainText.ReadOnly = True
        Me.txtQueryPlainText.Size = New System.Drawing.Size(760, 20)
        Me.txtQueryPlainText.TabIndex = 17
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.lblStatus, Me.ToolStripStatusLabel3, Me.ToolStripStatusLabel2, Me.lblNumRecords})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 521)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(760, 22)
        Me.StatusStrip1.TabIndex = 22
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(45, 17)
        Me.ToolStripStatusLabel1.Text = "Status: "
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(36, 17)
        Me.lblStatus.Text = "None"
        '
        'ToolStripStatusLabel3
        '
        Me.ToolStripStatusLabel3.Name = "ToolStripStatusLabel3"
        Me.ToolStripStatusLabel3.Size = New System.Drawing.Size(10, 17)
        Me.ToolStripStatusLabel3.Text = "|"
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(153, 17)
        Me.ToolStripStatusLabel2.Text = "Number of Records Found: "
        '
        'lblNumRecords
        '
        Me.lblNumRecords.Name = "lblNumRecords"
        Me.lblNumRecords.Size = New System.Drawing.Size(13, 17)
        Me.lblNumRecords.Text = "0"
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.cboValues)
        Me.Panel5.Controls.Add(Me.cboTables)
        Me.Panel5.Controls.Add(Me.cboFields)
        Me.Panel5.Controls.Add(Me.cboOperators)
        Me.Panel5.Controls.Add(Me.cboNextOperation)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel5.Location = New System.Drawing.Point(0, 499)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(760, 22)
        Me.Panel5.TabIndex = 23
        Me.Panel5.Visible = False
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.btnPreview2)
        Me.Panel6.Controls.Add(Me.btnOK)
        Me.Panel6.Controls.Add(Me.btnCancel)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel6.Location = New System.Drawing.Point(0, 471)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(760, 28)
        Me.Panel6.TabIndex = 24
        '
        'btnPreview2
        '
        Me.btnPreview2.Location = New System.Drawing.Point(520, 3)
        Me.btnPreview2.Name = "btnPreview2"
        Me.btnPreview2.Size = New System.Drawing.Size(75, 23)
        Me.btnPreview2.TabIndex = 2
        Me.btnPreview2.Text = "Preview"
        Me.btnPreview2.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(601, 3)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(682, 3)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 0
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'GetDataBackgroundWorker
        '
        Me.GetDataBackgroundWorker.WorkerReportsProgress = True
        '
        'AnimateTimer
        '
        Me.AnimateTimer.Interval = 500
        '
        'AdvancedQuery
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(760, 543)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel6)
        Me.Controls.Add(Me.Panel5)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "AdvancedQuery"
        Me.Text = "WelvoVia Query"
        CType(Me.cboTables, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboFields, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboOperators, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboValues, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboNextOperation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdResults, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdQuery, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuRightClick.ResumeLayout(False)
        CType(Me.QueryLineBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.picExpandDownArrow, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        CType(Me.picAnimation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grdResults As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents QueryLineBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents cboTables As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents cboFields As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents cboOperators As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents cboValues As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents cboNextOperation As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents grdQuery As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents btnPreview As System.Windows.Forms.ToolStripButton
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents cboQueries As System.Windows.Forms.ComboBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents txtSQL As System.Windows.Forms.RichTextBox
    Friend WithEvents btnShowSQL As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnLoad As System.Windows.Forms.ToolStripButton
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblNumRecords As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel3 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents GetDataBackgroundWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents mnuRightClick As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuMoveUp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMoveDown As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnEditBaseQuery As System.Windows.Forms.Button
    Friend WithEvents mnuDeleteRow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents picAnimation As System.Windows.Forms.PictureBox
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents AnimateTimer As System.Windows.Forms.Timer
    Friend WithEvents btnPreview2 As System.Windows.Forms.Button
    Friend WithEvents txtQueryDescription As System.Windows.Forms.TextBox
    Friend WithEvents txtQueryPlainText As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnInfo As System.Windows.Forms.ToolStripButton
    Friend WithEvents picExpandDownArrow As System.Windows.Forms.PictureBox

End Class
