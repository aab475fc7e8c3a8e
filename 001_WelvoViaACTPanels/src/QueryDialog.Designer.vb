Partial Class QueryDialog
    Inherits WelvoVia.BaseDialog

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(QueryDialog))
        Me.pnlSelections = New System.Windows.Forms.Panel
        Me.lstSelected = New System.Windows.Forms.ListView
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader7 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
        Me.mnuSelected = New System.Windows.Forms.ContextMenu
        Me.mnuAddlp = New System.Windows.Forms.MenuItem
        Me.mnuAddrp = New System.Windows.Forms.MenuItem
        Me.mnuRemovelp = New System.Windows.Forms.MenuItem
        Me.mnuRemoverp = New System.Windows.Forms.MenuItem
        Me.mnuChangeAndOr = New System.Windows.Forms.MenuItem
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.btnMoveDown = New System.Windows.Forms.Button
        Me.btnMoveUp = New System.Windows.Forms.Button
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.pnlPreview = New System.Windows.Forms.Panel
        Me.lstPreview = New System.Windows.Forms.ListView
        Me.pnlSelection = New System.Windows.Forms.Panel
        Me.cboAndOr = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.btnRemove = New System.Windows.Forms.Button
        Me.btnAdd = New System.Windows.Forms.Button
        Me.cboValues = New System.Windows.Forms.ComboBox
        Me.cboOperators = New System.Windows.Forms.ComboBox
        Me.cboFields = New System.Windows.Forms.ComboBox
        Me.cboComponents = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnPreview = New System.Windows.Forms.Button
        Me.lblRecordsFound = New System.Windows.Forms.Label
        Me.Panel2.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        Me.pnlSelections.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.pnlPreview.SuspendLayout()
        Me.pnlSelection.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.lblRecordsFound)
        Me.Panel2.Controls.Add(Me.btnPreview)
        Me.Panel2.Location = New System.Drawing.Point(0, 485)
        Me.Panel2.Size = New System.Drawing.Size(765, 32)
        Me.Panel2.Controls.SetChildIndex(Me.GroupBox1, 0)
        Me.Panel2.Controls.SetChildIndex(Me.btnOK, 0)
        Me.Panel2.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Panel2.Controls.SetChildIndex(Me.btnPreview, 0)
        Me.Panel2.Controls.SetChildIndex(Me.lblRecordsFound, 0)
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnOK.Location = New System.Drawing.Point(608, 5)
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(688, 5)
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.pnlSelections)
        Me.pnlMain.Controls.Add(Me.Splitter1)
        Me.pnlMain.Controls.Add(Me.pnlPreview)
        Me.pnlMain.Controls.Add(Me.pnlSelection)
        Me.pnlMain.Size = New System.Drawing.Size(765, 429)
        '
        'GroupBox1
        '
        Me.GroupBox1.Size = New System.Drawing.Size(747, 1)
        '
        'pnlSelections
        '
        Me.pnlSelections.Controls.Add(Me.lstSelected)
        Me.pnlSelections.Controls.Add(Me.Panel3)
        Me.pnlSelections.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSelections.Location = New System.Drawing.Point(0, 56)
        Me.pnlSelections.Name = "pnlSelections"
        Me.pnlSelections.Size = New System.Drawing.Size(765, 234)
        Me.pnlSelections.TabIndex = 5
        '
        'lstSelected
        '
        Me.lstSelected.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader6, Me.ColumnHeader4, Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader7, Me.ColumnHeader5})
        Me.lstSelected.ContextMenu = Me.mnuSelected
        Me.lstSelected.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstSelected.FullRowSelect = True
        Me.lstSelected.HideSelection = False
        Me.lstSelected.Location = New System.Drawing.Point(0, 0)
        Me.lstSelected.Name = "lstSelected"
        Me.lstSelected.Size = New System.Drawing.Size(725, 234)
        Me.lstSelected.TabIndex = 7
        Me.lstSelected.UseCompatibleStateImageBehavior = False
        Me.lstSelected.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "("
        Me.ColumnHeader6.Width = 20
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Component"
        Me.ColumnHeader4.Width = 175
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Field"
        Me.ColumnHeader1.Width = 175
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Operator"
        Me.ColumnHeader2.Width = 100
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Value"
        Me.ColumnHeader3.Width = 175
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = ")"
        Me.ColumnHeader7.Width = 20
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "And/Or"
        Me.ColumnHeader5.Width = 56
        '
        'mnuSelected
        '
        Me.mnuSelected.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAddlp, Me.mnuAddrp, Me.mnuRemovelp, Me.mnuRemoverp, Me.mnuChangeAndOr})
        '
        'mnuAddlp
        '
        Me.mnuAddlp.Index = 0
        Me.mnuAddlp.Text = "Add  "" ( """
        '
        'mnuAddrp
        '
        Me.mnuAddrp.Index = 1
        Me.mnuAddrp.Text = "Add  "" ) """
        '
        'mnuRemovelp
        '
        Me.mnuRemovelp.Index = 2
        Me.mnuRemovelp.Text = "Remove  "" ( """
        '
        'mnuRemoverp
        '
        Me.mnuRemoverp.Index = 3
        Me.mnuRemoverp.Text = "Remove  "" ) """
        '
        'mnuChangeAndOr
        '
        Me.mnuChangeAndOr.Index = 4
        Me.mnuChangeAndOr.Text = "Change And/Or"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.btnMoveDown)
        Me.Panel3.Controls.Add(Me.btnMoveUp)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel3.Location = New System.Drawing.Point(725, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(40, 234)
        Me.Panel3.TabIndex = 1
        '
        'btnMoveDown
        '
        Me.btnMoveDown.Image = CType(resources.GetObject("btnMoveDown.Image"), System.Drawing.Image)
        Me.btnMoveDown.Location = New System.Drawing.Point(8, 104)
        Me.btnMoveDown.Name = "btnMoveDown"
        Me.btnMoveDown.Size = New System.Drawing.Size(24, 23)
        Me.btnMoveDown.TabIndex = 9
        '
        'btnMoveUp
        '
        Me.btnMoveUp.Image = CType(resources.GetObject("btnMoveUp.Image"), System.Drawing.Image)
        Me.btnMoveUp.Location = New System.Drawing.Point(8, 72)
        Me.btnMoveUp.Name = "btnMoveUp"
        Me.btnMoveUp.Size = New System.Drawing.Size(24, 23)
        Me.btnMoveUp.TabIndex = 8
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter1.Location = New System.Drawing.Point(0, 290)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(765, 3)
        Me.Splitter1.TabIndex = 7
        Me.Splitter1.TabStop = False
        '
        'pnlPreview
        '
        Me.pnlPreview.Controls.Add(Me.lstPreview)
        Me.pnlPreview.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlPreview.Location = New System.Drawing.Point(0, 293)
        Me.pnlPreview.Name = "pnlPreview"
        Me.pnlPreview.Size = New System.Drawing.Size(765, 136)
        Me.pnlPreview.TabIndex = 6
        '
        'lstPreview
        '
        Me.lstPreview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstPreview.Location = New System.Drawing.Point(0, 0)
        Me.lstPreview.Name = "lstPreview"
        Me.lstPreview.Size = New System.Drawing.Size(765, 136)
        Me.lstPreview.TabIndex = 10
        Me.lstPreview.UseCompatibleStateImageBehavior = False
        Me.lstPreview.View = System.Windows.Forms.View.Details
        '
        'pnlSelection
        '
        Me.pnlSelection.Controls.Add(Me.cboAndOr)
        Me.pnlSelection.Controls.Add(Me.Label5)
        Me.pnlSelection.Controls.Add(Me.btnRemove)
        Me.pnlSelection.Controls.Add(Me.btnAdd)
        Me.pnlSelection.Controls.Add(Me.cboValues)
        Me.pnlSelection.Controls.Add(Me.cboOperators)
        Me.pnlSelection.Controls.Add(Me.cboFields)
        Me.pnlSelection.Controls.Add(Me.cboComponents)
        Me.pnlSelection.Controls.Add(Me.Label4)
        Me.pnlSelection.Controls.Add(Me.Label3)
        Me.pnlSelection.Controls.Add(Me.Label2)
        Me.pnlSelection.Controls.Add(Me.Label1)
        Me.pnlSelection.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSelection.Location = New System.Drawing.Point(0, 0)
        Me.pnlSelection.Name = "pnlSelection"
        Me.pnlSelection.Size = New System.Drawing.Size(765, 56)
        Me.pnlSelection.TabIndex = 4
        '
        'cboAndOr
        '
        Me.cboAndOr.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAndOr.Location = New System.Drawing.Point(592, 32)
        Me.cboAndOr.Name = "cboAndOr"
        Me.cboAndOr.Size = New System.Drawing.Size(72, 21)
        Me.cboAndOr.TabIndex = 4
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(592, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(64, 23)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "And/Or"
        '
        'btnRemove
        '
        Me.btnRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRemove.Location = New System.Drawing.Point(685, 32)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(75, 23)
        Me.btnRemove.TabIndex = 6
        Me.btnRemove.Text = "Remove"
        '
        'btnAdd
        '
        Me.btnAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAdd.Location = New System.Drawing.Point(685, 8)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(75, 23)
        Me.btnAdd.TabIndex = 5
        Me.btnAdd.Text = "Add"
        '
        'cboValues
        '
        Me.cboValues.Location = New System.Drawing.Point(440, 32)
        Me.cboValues.Name = "cboValues"
        Me.cboValues.Size = New System.Drawing.Size(144, 21)
        Me.cboValues.Sorted = True
        Me.cboValues.TabIndex = 3
        '
        'cboOperators
        '
        Me.cboOperators.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOperators.Location = New System.Drawing.Point(304, 32)
        Me.cboOperators.Name = "cboOperators"
        Me.cboOperators.Size = New System.Drawing.Size(128, 21)
        Me.cboOperators.Sorted = True
        Me.cboOperators.TabIndex = 2
        '
        'cboFields
        '
        Me.cboFields.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFields.Location = New System.Drawing.Point(152, 32)
        Me.cboFields.Name = "cboFields"
        Me.cboFields.Size = New System.Drawing.Size(144, 21)
        Me.cboFields.Sorted = True
        Me.cboFields.TabIndex = 1
        '
        'cboComponents
        '
        Me.cboComponents.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboComponents.Location = New System.Drawing.Point(0, 32)
        Me.cboComponents.Name = "cboComponents"
        Me.cboComponents.Size = New System.Drawing.Size(144, 21)
        Me.cboComponents.Sorted = True
        Me.cboComponents.TabIndex = 0
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(440, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(100, 23)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Value"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(304, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(100, 23)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Operator"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(152, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 23)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Field"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(0, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 23)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Component"
        '
        'btnPreview
        '
        Me.btnPreview.Location = New System.Drawing.Point(0, 5)
        Me.btnPreview.Name = "btnPreview"
        Me.btnPreview.Size = New System.Drawing.Size(75, 23)
        Me.btnPreview.TabIndex = 12
        Me.btnPreview.Text = "Preview"
        '
        'lblRecordsFound
        '
        Me.lblRecordsFound.Location = New System.Drawing.Point(80, 16)
        Me.lblRecordsFound.Name = "lblRecordsFound"
        Me.lblRecordsFound.Size = New System.Drawing.Size(176, 23)
        Me.lblRecordsFound.TabIndex = 13
        '
        'QueryDialog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(765, 517)
        Me.Name = "QueryDialog"
        Me.Text = "Query Designer"
        Me.Title = "Query Designer"
        Me.Panel2.ResumeLayout(False)
        Me.pnlMain.ResumeLayout(False)
        Me.pnlSelections.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.pnlPreview.ResumeLayout(False)
        Me.pnlSelection.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlSelections As System.Windows.Forms.Panel
    Friend WithEvents lstSelected As System.Windows.Forms.ListView
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents btnMoveDown As System.Windows.Forms.Button
    Friend WithEvents btnMoveUp As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents pnlPreview As System.Windows.Forms.Panel
    Friend WithEvents lstPreview As System.Windows.Forms.ListView
    Friend WithEvents pnlSelection As System.Windows.Forms.Panel
    Friend WithEvents cboAndOr As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents cboValues As System.Windows.Forms.ComboBox
    Friend WithEvents cboOperators As System.Windows.Forms.ComboBox
    Friend WithEvents cboFields As System.Windows.Forms.ComboBox
    Friend WithEvents cboComponents As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents mnuSelected As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuAddlp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAddrp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRemovelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRemoverp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuChangeAndOr As System.Windows.Forms.MenuItem
    Friend WithEvents btnPreview As System.Windows.Forms.Button
    Friend WithEvents ColumnDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents lblRecordsFound As System.Windows.Forms.Label
End Class
