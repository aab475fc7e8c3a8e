<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GraphPreferencesControl
    Inherits WelvoVia.BaseDisplayStyleProperties

    'UserControl overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GraphPreferencesControl))
        Me.optAverage = New System.Windows.Forms.RadioButton()
        Me.cboGroup = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.optSum = New System.Windows.Forms.RadioButton()
        Me.optCount = New System.Windows.Forms.RadioButton()
        Me.cboValue = New System.Windows.Forms.ComboBox()
        Me.cboCategory = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.optLineGraph = New System.Windows.Forms.RadioButton()
        Me.optFunnelGraph = New System.Windows.Forms.RadioButton()
        Me.optDonutGraph = New System.Windows.Forms.RadioButton()
        Me.optPieGraph = New System.Windows.Forms.RadioButton()
        Me.optBarGraph = New System.Windows.Forms.RadioButton()
        Me.chkUseSmartBreaks = New System.Windows.Forms.CheckBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.chkUseShortFieldList = New System.Windows.Forms.CheckBox()
        Me.chkShowValues = New System.Windows.Forms.CheckBox()
        Me.chkUse3D = New System.Windows.Forms.CheckBox()
        Me.btnGroupHelp = New System.Windows.Forms.Button()
        Me.btnCategoryHelp = New System.Windows.Forms.Button()
        Me.picPreview = New System.Windows.Forms.PictureBox()
        Me.btnValueHelp = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.optRight = New System.Windows.Forms.RadioButton()
        Me.optBottom = New System.Windows.Forms.RadioButton()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtTarget = New System.Windows.Forms.NumericUpDown()
        Me.grpTarget = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.pnlTargetColor = New System.Windows.Forms.Panel()
        Me.GroupBox1.SuspendLayout()
        CType(Me.picPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.txtTarget, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpTarget.SuspendLayout()
        Me.SuspendLayout()
        '
        'optAverage
        '
        Me.optAverage.AutoSize = True
        Me.optAverage.Location = New System.Drawing.Point(112, 16)
        Me.optAverage.Name = "optAverage"
        Me.optAverage.Size = New System.Drawing.Size(65, 17)
        Me.optAverage.TabIndex = 17
        Me.optAverage.Text = "Average"
        Me.optAverage.UseVisualStyleBackColor = True
        '
        'cboGroup
        '
        Me.cboGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboGroup.FormattingEnabled = True
        Me.cboGroup.Location = New System.Drawing.Point(88, 40)
        Me.cboGroup.Name = "cboGroup"
        Me.cboGroup.Size = New System.Drawing.Size(266, 21)
        Me.cboGroup.Sorted = True
        Me.cboGroup.TabIndex = 16
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(61, 13)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "Group Field"
        '
        'optSum
        '
        Me.optSum.AutoSize = True
        Me.optSum.Location = New System.Drawing.Point(64, 16)
        Me.optSum.Name = "optSum"
        Me.optSum.Size = New System.Drawing.Size(46, 17)
        Me.optSum.TabIndex = 14
        Me.optSum.Text = "Sum"
        Me.optSum.UseVisualStyleBackColor = True
        '
        'optCount
        '
        Me.optCount.AutoSize = True
        Me.optCount.Checked = True
        Me.optCount.Location = New System.Drawing.Point(8, 16)
        Me.optCount.Name = "optCount"
        Me.optCount.Size = New System.Drawing.Size(53, 17)
        Me.optCount.TabIndex = 13
        Me.optCount.TabStop = True
        Me.optCount.Text = "Count"
        Me.optCount.UseVisualStyleBackColor = True
        '
        'cboValue
        '
        Me.cboValue.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboValue.FormattingEnabled = True
        Me.cboValue.Location = New System.Drawing.Point(88, 40)
        Me.cboValue.Name = "cboValue"
        Me.cboValue.Size = New System.Drawing.Size(266, 21)
        Me.cboValue.Sorted = True
        Me.cboValue.TabIndex = 12
        '
        'cboCategory
        '
        Me.cboCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCategory.FormattingEnabled = True
        Me.cboCategory.Location = New System.Drawing.Point(88, 16)
        Me.cboCategory.Name = "cboCategory"
        Me.cboCategory.Size = New System.Drawing.Size(266, 21)
        Me.cboCategory.Sorted = True
        Me.cboCategory.TabIndex = 11
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(59, 13)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Value Field"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 13)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Category Field"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.optLineGraph)
        Me.GroupBox1.Controls.Add(Me.optFunnelGraph)
        Me.GroupBox1.Controls.Add(Me.optDonutGraph)
        Me.GroupBox1.Controls.Add(Me.optPieGraph)
        Me.GroupBox1.Controls.Add(Me.optBarGraph)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(101, 136)
        Me.GroupBox1.TabIndex = 23
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Styles"
        '
        'optLineGraph
        '
        Me.optLineGraph.AutoSize = True
        Me.optLineGraph.Location = New System.Drawing.Point(8, 88)
        Me.optLineGraph.Name = "optLineGraph"
        Me.optLineGraph.Size = New System.Drawing.Size(77, 17)
        Me.optLineGraph.TabIndex = 8
        Me.optLineGraph.TabStop = True
        Me.optLineGraph.Text = "Line Graph"
        Me.optLineGraph.UseVisualStyleBackColor = True
        '
        'optFunnelGraph
        '
        Me.optFunnelGraph.AutoSize = True
        Me.optFunnelGraph.Location = New System.Drawing.Point(8, 112)
        Me.optFunnelGraph.Name = "optFunnelGraph"
        Me.optFunnelGraph.Size = New System.Drawing.Size(57, 17)
        Me.optFunnelGraph.TabIndex = 7
        Me.optFunnelGraph.TabStop = True
        Me.optFunnelGraph.Text = "Funnel"
        Me.optFunnelGraph.UseVisualStyleBackColor = True
        '
        'optDonutGraph
        '
        Me.optDonutGraph.AutoSize = True
        Me.optDonutGraph.Location = New System.Drawing.Point(8, 64)
        Me.optDonutGraph.Name = "optDonutGraph"
        Me.optDonutGraph.Size = New System.Drawing.Size(86, 17)
        Me.optDonutGraph.TabIndex = 6
        Me.optDonutGraph.TabStop = True
        Me.optDonutGraph.Text = "Donut Graph"
        Me.optDonutGraph.UseVisualStyleBackColor = True
        '
        'optPieGraph
        '
        Me.optPieGraph.AutoSize = True
        Me.optPieGraph.Location = New System.Drawing.Point(8, 40)
        Me.optPieGraph.Name = "optPieGraph"
        Me.optPieGraph.Size = New System.Drawing.Size(72, 17)
        Me.optPieGraph.TabIndex = 4
        Me.optPieGraph.TabStop = True
        Me.optPieGraph.Text = "Pie Graph"
        Me.optPieGraph.UseVisualStyleBackColor = True
        '
        'optBarGraph
        '
        Me.optBarGraph.AutoSize = True
        Me.optBarGraph.Location = New System.Drawing.Point(8, 16)
        Me.optBarGraph.Name = "optBarGraph"
        Me.optBarGraph.Size = New System.Drawing.Size(73, 17)
        Me.optBarGraph.TabIndex = 5
        Me.optBarGraph.TabStop = True
        Me.optBarGraph.Text = "Bar Graph"
        Me.optBarGraph.UseVisualStyleBackColor = True
        '
        'chkUseSmartBreaks
        '
        Me.chkUseSmartBreaks.AutoSize = True
        Me.chkUseSmartBreaks.Location = New System.Drawing.Point(16, 288)
        Me.chkUseSmartBreaks.Name = "chkUseSmartBreaks"
        Me.chkUseSmartBreaks.Size = New System.Drawing.Size(111, 17)
        Me.chkUseSmartBreaks.TabIndex = 24
        Me.chkUseSmartBreaks.Text = "Use Smart Breaks"
        Me.chkUseSmartBreaks.UseVisualStyleBackColor = True
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 500000
        Me.ToolTip1.InitialDelay = 500
        Me.ToolTip1.ReshowDelay = 10
        '
        'chkUseShortFieldList
        '
        Me.chkUseShortFieldList.AutoSize = True
        Me.chkUseShortFieldList.Location = New System.Drawing.Point(176, 288)
        Me.chkUseShortFieldList.Name = "chkUseShortFieldList"
        Me.chkUseShortFieldList.Size = New System.Drawing.Size(127, 17)
        Me.chkUseShortFieldList.TabIndex = 37
        Me.chkUseShortFieldList.Text = "Show Common Fields"
        Me.ToolTip1.SetToolTip(Me.chkUseShortFieldList, "Limit the field lists above to only show commonly graphed fields.  Uncheck this bo" & _
        "x to be able to filter on all fields.")
        Me.chkUseShortFieldList.UseVisualStyleBackColor = True
        '
        'chkShowValues
        '
        Me.chkShowValues.AutoSize = True
        Me.chkShowValues.Location = New System.Drawing.Point(16, 312)
        Me.chkShowValues.Name = "chkShowValues"
        Me.chkShowValues.Size = New System.Drawing.Size(88, 17)
        Me.chkShowValues.TabIndex = 25
        Me.chkShowValues.Text = "Show Values"
        Me.chkShowValues.UseVisualStyleBackColor = True
        '
        'chkUse3D
        '
        Me.chkUse3D.AutoSize = True
        Me.chkUse3D.Location = New System.Drawing.Point(16, 336)
        Me.chkUse3D.Name = "chkUse3D"
        Me.chkUse3D.Size = New System.Drawing.Size(62, 17)
        Me.chkUse3D.TabIndex = 26
        Me.chkUse3D.Text = "Use 3D"
        Me.chkUse3D.UseVisualStyleBackColor = True
        '
        'btnGroupHelp
        '
        Me.btnGroupHelp.Image = CType(resources.GetObject("btnGroupHelp.Image"), System.Drawing.Image)
        Me.btnGroupHelp.Location = New System.Drawing.Point(360, 38)
        Me.btnGroupHelp.Name = "btnGroupHelp"
        Me.btnGroupHelp.Size = New System.Drawing.Size(23, 23)
        Me.btnGroupHelp.TabIndex = 22
        Me.btnGroupHelp.UseVisualStyleBackColor = True
        '
        'btnCategoryHelp
        '
        Me.btnCategoryHelp.Image = CType(resources.GetObject("btnCategoryHelp.Image"), System.Drawing.Image)
        Me.btnCategoryHelp.Location = New System.Drawing.Point(360, 14)
        Me.btnCategoryHelp.Name = "btnCategoryHelp"
        Me.btnCategoryHelp.Size = New System.Drawing.Size(23, 23)
        Me.btnCategoryHelp.TabIndex = 21
        Me.btnCategoryHelp.UseVisualStyleBackColor = True
        '
        'picPreview
        '
        Me.picPreview.Location = New System.Drawing.Point(112, 8)
        Me.picPreview.Name = "picPreview"
        Me.picPreview.Size = New System.Drawing.Size(296, 100)
        Me.picPreview.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picPreview.TabIndex = 18
        Me.picPreview.TabStop = False
        '
        'btnValueHelp
        '
        Me.btnValueHelp.Image = CType(resources.GetObject("btnValueHelp.Image"), System.Drawing.Image)
        Me.btnValueHelp.Location = New System.Drawing.Point(360, 35)
        Me.btnValueHelp.Name = "btnValueHelp"
        Me.btnValueHelp.Size = New System.Drawing.Size(23, 23)
        Me.btnValueHelp.TabIndex = 27
        Me.btnValueHelp.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cboValue)
        Me.GroupBox2.Controls.Add(Me.btnValueHelp)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.optCount)
        Me.GroupBox2.Controls.Add(Me.optSum)
        Me.GroupBox2.Controls.Add(Me.optAverage)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 216)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(389, 64)
        Me.GroupBox2.TabIndex = 28
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Y-Axis"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.cboCategory)
        Me.GroupBox3.Controls.Add(Me.cboGroup)
        Me.GroupBox3.Controls.Add(Me.btnCategoryHelp)
        Me.GroupBox3.Controls.Add(Me.btnGroupHelp)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 144)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(389, 64)
        Me.GroupBox3.TabIndex = 29
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "X-Axis"
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(440, 8)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(75, 23)
        Me.btnHelp.TabIndex = 30
        Me.btnHelp.Text = "Help"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'optRight
        '
        Me.optRight.AutoSize = True
        Me.optRight.Location = New System.Drawing.Point(8, 16)
        Me.optRight.Name = "optRight"
        Me.optRight.Size = New System.Drawing.Size(74, 17)
        Me.optRight.TabIndex = 31
        Me.optRight.TabStop = True
        Me.optRight.Text = "Right Side"
        Me.optRight.UseVisualStyleBackColor = True
        '
        'optBottom
        '
        Me.optBottom.AutoSize = True
        Me.optBottom.Location = New System.Drawing.Point(8, 40)
        Me.optBottom.Name = "optBottom"
        Me.optBottom.Size = New System.Drawing.Size(58, 17)
        Me.optBottom.TabIndex = 32
        Me.optBottom.TabStop = True
        Me.optBottom.Text = "Bottom"
        Me.optBottom.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.optRight)
        Me.GroupBox4.Controls.Add(Me.optBottom)
        Me.GroupBox4.Location = New System.Drawing.Point(403, 144)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(112, 64)
        Me.GroupBox4.TabIndex = 33
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Legend Position"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(34, 13)
        Me.Label4.TabIndex = 34
        Me.Label4.Text = "Value"
        '
        'txtTarget
        '
        Me.txtTarget.Location = New System.Drawing.Point(48, 16)
        Me.txtTarget.Maximum = New Decimal(New Integer() {2147483647, 0, 0, 0})
        Me.txtTarget.Name = "txtTarget"
        Me.txtTarget.Size = New System.Drawing.Size(56, 20)
        Me.txtTarget.TabIndex = 35
        '
        'grpTarget
        '
        Me.grpTarget.Controls.Add(Me.Label5)
        Me.grpTarget.Controls.Add(Me.pnlTargetColor)
        Me.grpTarget.Controls.Add(Me.txtTarget)
        Me.grpTarget.Controls.Add(Me.Label4)
        Me.grpTarget.Location = New System.Drawing.Point(403, 216)
        Me.grpTarget.Name = "grpTarget"
        Me.grpTarget.Size = New System.Drawing.Size(112, 72)
        Me.grpTarget.TabIndex = 36
        Me.grpTarget.TabStop = False
        Me.grpTarget.Text = "Target"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(8, 40)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(31, 13)
        Me.Label5.TabIndex = 37
        Me.Label5.Text = "Color"
        '
        'pnlTargetColor
        '
        Me.pnlTargetColor.BackColor = System.Drawing.Color.Red
        Me.pnlTargetColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlTargetColor.Location = New System.Drawing.Point(48, 40)
        Me.pnlTargetColor.Name = "pnlTargetColor"
        Me.pnlTargetColor.Size = New System.Drawing.Size(24, 24)
        Me.pnlTargetColor.TabIndex = 36
        '
        'GraphPreferencesControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.chkUseShortFieldList)
        Me.Controls.Add(Me.grpTarget)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.chkUse3D)
        Me.Controls.Add(Me.chkShowValues)
        Me.Controls.Add(Me.chkUseSmartBreaks)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.picPreview)
        Me.Name = "GraphPreferencesControl"
        Me.Size = New System.Drawing.Size(518, 353)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.picPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.txtTarget, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpTarget.ResumeLayout(False)
        Me.grpTarget.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents optAverage As System.Windows.Forms.RadioButton
    Friend WithEvents cboGroup As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents optSum As System.Windows.Forms.RadioButton
    Friend WithEvents optCount As System.Windows.Forms.RadioButton
    Friend WithEvents cboValue As System.Windows.Forms.ComboBox
    Friend WithEvents cboCategory As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents picPreview As System.Windows.Forms.PictureBox
    Friend WithEvents btnCategoryHelp As System.Windows.Forms.Button
    Friend WithEvents btnGroupHelp As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents optFunnelGraph As System.Windows.Forms.RadioButton
    Friend WithEvents optDonutGraph As System.Windows.Forms.RadioButton
    Friend WithEvents optPieGraph As System.Windows.Forms.RadioButton
    Friend WithEvents optBarGraph As System.Windows.Forms.RadioButton
    Friend WithEvents chkUseSmartBreaks As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents chkShowValues As System.Windows.Forms.CheckBox
    Friend WithEvents optLineGraph As System.Windows.Forms.RadioButton
    Friend WithEvents chkUse3D As System.Windows.Forms.CheckBox
    Friend WithEvents btnValueHelp As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents optRight As System.Windows.Forms.RadioButton
    Friend WithEvents optBottom As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtTarget As System.Windows.Forms.NumericUpDown
    Friend WithEvents grpTarget As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents pnlTargetColor As System.Windows.Forms.Panel
    Friend WithEvents chkUseShortFieldList As System.Windows.Forms.CheckBox

End Class
