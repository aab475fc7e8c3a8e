<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UltraListPropertiesControl
    Inherits BaseDisplayStyleProperties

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
        Dim UltraExplorerBarGroup2 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
        Dim UltraExplorerBarItem2 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.btnMoveDown = New System.Windows.Forms.Button
        Me.btnMoveUp = New System.Windows.Forms.Button
        Me.btnRemove = New System.Windows.Forms.Button
        Me.btnAdd = New System.Windows.Forms.Button
        Me.lstSelectedColumns = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.lstColumns = New System.Windows.Forms.ListView
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.chkEnableColorCoding = New System.Windows.Forms.CheckBox
        Me.btnSetFont = New System.Windows.Forms.Button
        Me.lstAllColumns = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar
        Me.picRight = New System.Windows.Forms.PictureBox
        Me.picLeft = New System.Windows.Forms.PictureBox
        Me.picUp = New System.Windows.Forms.PictureBox
        Me.picDown = New System.Windows.Forms.PictureBox
        Me.chkShowGridLines = New System.Windows.Forms.CheckBox
        CType(Me.lstAllColumns, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picRight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picUp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnMoveDown
        '
        Me.btnMoveDown.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnMoveDown.Image = My.Resources.Resources.ArrowDown
        Me.btnMoveDown.Location = New System.Drawing.Point(336, 355)
        Me.btnMoveDown.Name = "btnMoveDown"
        Me.btnMoveDown.Size = New System.Drawing.Size(32, 32)
        Me.btnMoveDown.TabIndex = 25
        Me.btnMoveDown.Visible = False
        '
        'btnMoveUp
        '
        Me.btnMoveUp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnMoveUp.Image = My.Resources.Resources.ArrowUp
        Me.btnMoveUp.Location = New System.Drawing.Point(336, 318)
        Me.btnMoveUp.Name = "btnMoveUp"
        Me.btnMoveUp.Size = New System.Drawing.Size(32, 32)
        Me.btnMoveUp.TabIndex = 24
        Me.btnMoveUp.Visible = False
        '
        'btnRemove
        '
        Me.btnRemove.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRemove.Image = My.Resources.Resources.ArrowLeft
        Me.btnRemove.Location = New System.Drawing.Point(298, 318)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(32, 32)
        Me.btnRemove.TabIndex = 21
        Me.btnRemove.Visible = False
        '
        'btnAdd
        '
        Me.btnAdd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAdd.Image = My.Resources.Resources.ArrowRight
        Me.btnAdd.Location = New System.Drawing.Point(298, 355)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(32, 32)
        Me.btnAdd.TabIndex = 20
        Me.btnAdd.Visible = False
        '
        'lstSelectedColumns
        '
        Me.lstSelectedColumns.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lstSelectedColumns.FullRowSelect = True
        Me.lstSelectedColumns.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lstSelectedColumns.Location = New System.Drawing.Point(233, 26)
        Me.lstSelectedColumns.Name = "lstSelectedColumns"
        Me.lstSelectedColumns.Size = New System.Drawing.Size(186, 286)
        Me.lstSelectedColumns.TabIndex = 19
        Me.lstSelectedColumns.UseCompatibleStateImageBehavior = False
        Me.lstSelectedColumns.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Column"
        Me.ColumnHeader1.Width = 180
        '
        'lstColumns
        '
        Me.lstColumns.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2})
        Me.lstColumns.FullRowSelect = True
        Me.lstColumns.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lstColumns.Location = New System.Drawing.Point(478, 86)
        Me.lstColumns.Name = "lstColumns"
        Me.lstColumns.Size = New System.Drawing.Size(186, 286)
        Me.lstColumns.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lstColumns.TabIndex = 18
        Me.lstColumns.UseCompatibleStateImageBehavior = False
        Me.lstColumns.View = System.Windows.Forms.View.Details
        Me.lstColumns.Visible = False
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Column"
        Me.ColumnHeader2.Width = 180
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(230, 10)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 23)
        Me.Label2.TabIndex = 23
        Me.Label2.Text = "Selected Columns"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(3, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 23)
        Me.Label1.TabIndex = 22
        Me.Label1.Text = "Available Columns"
        '
        'chkEnableColorCoding
        '
        Me.chkEnableColorCoding.AutoSize = True
        Me.chkEnableColorCoding.BackColor = System.Drawing.Color.Transparent
        Me.chkEnableColorCoding.Location = New System.Drawing.Point(6, 341)
        Me.chkEnableColorCoding.Name = "chkEnableColorCoding"
        Me.chkEnableColorCoding.Size = New System.Drawing.Size(118, 17)
        Me.chkEnableColorCoding.TabIndex = 26
        Me.chkEnableColorCoding.Text = "Color Code By User"
        Me.chkEnableColorCoding.UseVisualStyleBackColor = False
        Me.chkEnableColorCoding.Visible = False
        '
        'btnSetFont
        '
        Me.btnSetFont.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSetFont.Location = New System.Drawing.Point(425, 26)
        Me.btnSetFont.Name = "btnSetFont"
        Me.btnSetFont.Size = New System.Drawing.Size(75, 23)
        Me.btnSetFont.TabIndex = 27
        Me.btnSetFont.Text = "Set Font"
        Me.btnSetFont.UseVisualStyleBackColor = True
        '
        'lstAllColumns
        '
        Me.lstAllColumns.AutoScrollStyle = CType(1, Infragistics.Win.UltraWinExplorerBar.AutoScrollStyle)
        UltraExplorerBarItem2.Checked = True
        UltraExplorerBarItem2.Text = "New Item"
        UltraExplorerBarGroup2.Items.AddRange(New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem() {UltraExplorerBarItem2})
        UltraExplorerBarGroup2.Text = "New Group"
        Me.lstAllColumns.Groups.AddRange(New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup() {UltraExplorerBarGroup2})
        Appearance3.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lstAllColumns.GroupSettings.AppearancesSmall.HeaderAppearance = Appearance3
        Me.lstAllColumns.ItemSettings.Style = CType(2, Infragistics.Win.UltraWinExplorerBar.ItemStyle)
        Me.lstAllColumns.ItemSettings.UseDefaultImage = Infragistics.Win.DefaultableBoolean.[False]
        Me.lstAllColumns.Location = New System.Drawing.Point(6, 26)
        Me.lstAllColumns.Name = "lstAllColumns"
        Me.lstAllColumns.NavigationAllowGroupReorder = False
        Me.lstAllColumns.Size = New System.Drawing.Size(175, 286)
        Me.lstAllColumns.Style = CType(4, Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarStyle)
        Me.lstAllColumns.TabIndex = 29
        Me.lstAllColumns.UseLargeGroupHeaderImages = Infragistics.Win.DefaultableBoolean.[False]
        Me.lstAllColumns.ViewStyle = CType(6, Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarViewStyle)
        '
        'picRight
        '
        Me.picRight.Image = My.Resources.Resources.ArrowLeft
        Me.picRight.Location = New System.Drawing.Point(192, 147)
        Me.picRight.Name = "picRight"
        Me.picRight.Size = New System.Drawing.Size(32, 32)
        Me.picRight.TabIndex = 30
        Me.picRight.TabStop = False
        '
        'picLeft
        '
        Me.picLeft.Image = My.Resources.Resources.ArrowRight
        Me.picLeft.Location = New System.Drawing.Point(192, 185)
        Me.picLeft.Name = "picLeft"
        Me.picLeft.Size = New System.Drawing.Size(32, 32)
        Me.picLeft.TabIndex = 31
        Me.picLeft.TabStop = False
        '
        'picUp
        '
        Me.picUp.Image = My.Resources.Resources.ArrowUp
        Me.picUp.Location = New System.Drawing.Point(425, 147)
        Me.picUp.Name = "picUp"
        Me.picUp.Size = New System.Drawing.Size(32, 32)
        Me.picUp.TabIndex = 32
        Me.picUp.TabStop = False
        '
        'picDown
        '
        Me.picDown.Image = My.Resources.Resources.ArrowDown
        Me.picDown.Location = New System.Drawing.Point(425, 185)
        Me.picDown.Name = "picDown"
        Me.picDown.Size = New System.Drawing.Size(32, 32)
        Me.picDown.TabIndex = 33
        Me.picDown.TabStop = False
        '
        'chkShowGridLines
        '
        Me.chkShowGridLines.AutoSize = True
        Me.chkShowGridLines.BackColor = System.Drawing.Color.Transparent
        Me.chkShowGridLines.Location = New System.Drawing.Point(6, 318)
        Me.chkShowGridLines.Name = "chkShowGridLines"
        Me.chkShowGridLines.Size = New System.Drawing.Size(103, 17)
        Me.chkShowGridLines.TabIndex = 34
        Me.chkShowGridLines.Text = "Show Grid Lines"
        Me.chkShowGridLines.UseVisualStyleBackColor = False
        '
        'UltraListPropertiesControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.chkShowGridLines)
        Me.Controls.Add(Me.picDown)
        Me.Controls.Add(Me.picUp)
        Me.Controls.Add(Me.picLeft)
        Me.Controls.Add(Me.picRight)
        Me.Controls.Add(Me.lstAllColumns)
        Me.Controls.Add(Me.btnSetFont)
        Me.Controls.Add(Me.chkEnableColorCoding)
        Me.Controls.Add(Me.btnMoveDown)
        Me.Controls.Add(Me.btnMoveUp)
        Me.Controls.Add(Me.btnRemove)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.lstSelectedColumns)
        Me.Controls.Add(Me.lstColumns)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Name = "UltraListPropertiesControl"
        Me.Size = New System.Drawing.Size(669, 396)
        CType(Me.lstAllColumns, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picRight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLeft, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picUp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnMoveDown As System.Windows.Forms.Button
    Friend WithEvents btnMoveUp As System.Windows.Forms.Button
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents lstSelectedColumns As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lstColumns As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkEnableColorCoding As System.Windows.Forms.CheckBox
    Friend WithEvents btnSetFont As System.Windows.Forms.Button
    Friend WithEvents lstAllColumns As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar
    Friend WithEvents picRight As System.Windows.Forms.PictureBox
    Friend WithEvents picLeft As System.Windows.Forms.PictureBox
    Friend WithEvents picUp As System.Windows.Forms.PictureBox
    Friend WithEvents picDown As System.Windows.Forms.PictureBox
    Friend WithEvents chkShowGridLines As System.Windows.Forms.CheckBox

End Class
