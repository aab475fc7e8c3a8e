<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FieldProperties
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
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel
        Me.pnlLabelText = New System.Windows.Forms.FlowLayoutPanel
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtLabelText = New System.Windows.Forms.TextBox
        Me.pnlLabelFont = New System.Windows.Forms.FlowLayoutPanel
        Me.Label11 = New System.Windows.Forms.Label
        Me.btnLabelFont = New System.Windows.Forms.Button
        Me.pnlFieldWidth = New System.Windows.Forms.FlowLayoutPanel
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtFieldWidth = New System.Windows.Forms.NumericUpDown
        Me.Label2 = New System.Windows.Forms.Label
        Me.pnlFieldHeight = New System.Windows.Forms.FlowLayoutPanel
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtNumLines = New System.Windows.Forms.NumericUpDown
        Me.pnlRowSpan = New System.Windows.Forms.FlowLayoutPanel
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtRowSpan = New System.Windows.Forms.NumericUpDown
        Me.pnlColumnSpan = New System.Windows.Forms.FlowLayoutPanel
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtColumnSpan = New System.Windows.Forms.NumericUpDown
        Me.pnlLabelColor = New System.Windows.Forms.FlowLayoutPanel
        Me.Label6 = New System.Windows.Forms.Label
        Me.picTextColor = New System.Windows.Forms.PictureBox
        Me.pnlFieldColor = New System.Windows.Forms.FlowLayoutPanel
        Me.Label7 = New System.Windows.Forms.Label
        Me.picFieldColor = New System.Windows.Forms.PictureBox
        Me.pnlFieldTextColor = New System.Windows.Forms.FlowLayoutPanel
        Me.Label8 = New System.Windows.Forms.Label
        Me.picFieldTextColor = New System.Windows.Forms.PictureBox
        Me.pnlFieldBackgroundColor = New System.Windows.Forms.FlowLayoutPanel
        Me.Label10 = New System.Windows.Forms.Label
        Me.picFieldBackgroundColor = New System.Windows.Forms.PictureBox
        Me.FlowLayoutPanel5 = New System.Windows.Forms.FlowLayoutPanel
        Me.btnOK = New System.Windows.Forms.Button
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.pnlLabelText.SuspendLayout()
        Me.pnlLabelFont.SuspendLayout()
        Me.pnlFieldWidth.SuspendLayout()
        CType(Me.txtFieldWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlFieldHeight.SuspendLayout()
        CType(Me.txtNumLines, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlRowSpan.SuspendLayout()
        CType(Me.txtRowSpan, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlColumnSpan.SuspendLayout()
        CType(Me.txtColumnSpan, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlLabelColor.SuspendLayout()
        CType(Me.picTextColor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlFieldColor.SuspendLayout()
        CType(Me.picFieldColor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlFieldTextColor.SuspendLayout()
        CType(Me.picFieldTextColor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlFieldBackgroundColor.SuspendLayout()
        CType(Me.picFieldBackgroundColor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FlowLayoutPanel5.SuspendLayout()
        Me.SuspendLayout()
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.pnlLabelText)
        Me.FlowLayoutPanel1.Controls.Add(Me.pnlLabelFont)
        Me.FlowLayoutPanel1.Controls.Add(Me.pnlFieldWidth)
        Me.FlowLayoutPanel1.Controls.Add(Me.pnlFieldHeight)
        Me.FlowLayoutPanel1.Controls.Add(Me.pnlRowSpan)
        Me.FlowLayoutPanel1.Controls.Add(Me.pnlColumnSpan)
        Me.FlowLayoutPanel1.Controls.Add(Me.pnlLabelColor)
        Me.FlowLayoutPanel1.Controls.Add(Me.pnlFieldColor)
        Me.FlowLayoutPanel1.Controls.Add(Me.pnlFieldTextColor)
        Me.FlowLayoutPanel1.Controls.Add(Me.pnlFieldBackgroundColor)
        Me.FlowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(191, 281)
        Me.FlowLayoutPanel1.TabIndex = 0
        '
        'pnlLabelText
        '
        Me.pnlLabelText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlLabelText.Controls.Add(Me.Label9)
        Me.pnlLabelText.Controls.Add(Me.txtLabelText)
        Me.pnlLabelText.Location = New System.Drawing.Point(3, 0)
        Me.pnlLabelText.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.pnlLabelText.Name = "pnlLabelText"
        Me.pnlLabelText.Size = New System.Drawing.Size(269, 27)
        Me.pnlLabelText.TabIndex = 9
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(3, 3)
        Me.Label9.Margin = New System.Windows.Forms.Padding(3)
        Me.Label9.Name = "Label9"
        Me.Label9.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.Label9.Size = New System.Drawing.Size(63, 21)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "Label Text"
        '
        'txtLabelText
        '
        Me.txtLabelText.Location = New System.Drawing.Point(72, 3)
        Me.txtLabelText.Name = "txtLabelText"
        Me.txtLabelText.Size = New System.Drawing.Size(113, 20)
        Me.txtLabelText.TabIndex = 1
        '
        'pnlLabelFont
        '
        Me.pnlLabelFont.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlLabelFont.Controls.Add(Me.Label11)
        Me.pnlLabelFont.Controls.Add(Me.btnLabelFont)
        Me.pnlLabelFont.Location = New System.Drawing.Point(3, 27)
        Me.pnlLabelFont.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.pnlLabelFont.Name = "pnlLabelFont"
        Me.pnlLabelFont.Size = New System.Drawing.Size(269, 27)
        Me.pnlLabelFont.TabIndex = 11
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(3, 3)
        Me.Label11.Margin = New System.Windows.Forms.Padding(3)
        Me.Label11.Name = "Label11"
        Me.Label11.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.Label11.Size = New System.Drawing.Size(128, 21)
        Me.Label11.TabIndex = 0
        Me.Label11.Text = "Label Font"
        '
        'btnLabelFont
        '
        Me.btnLabelFont.Image = My.Resources.Resources.Font
        Me.btnLabelFont.Location = New System.Drawing.Point(137, 3)
        Me.btnLabelFont.Name = "btnLabelFont"
        Me.btnLabelFont.Size = New System.Drawing.Size(23, 23)
        Me.btnLabelFont.TabIndex = 1
        Me.btnLabelFont.UseVisualStyleBackColor = True
        '
        'pnlFieldWidth
        '
        Me.pnlFieldWidth.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlFieldWidth.Controls.Add(Me.Label1)
        Me.pnlFieldWidth.Controls.Add(Me.txtFieldWidth)
        Me.pnlFieldWidth.Controls.Add(Me.Label2)
        Me.pnlFieldWidth.Location = New System.Drawing.Point(3, 54)
        Me.pnlFieldWidth.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.pnlFieldWidth.Name = "pnlFieldWidth"
        Me.pnlFieldWidth.Size = New System.Drawing.Size(269, 27)
        Me.pnlFieldWidth.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(3, 3)
        Me.Label1.Margin = New System.Windows.Forms.Padding(3)
        Me.Label1.Name = "Label1"
        Me.Label1.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.Label1.Size = New System.Drawing.Size(100, 21)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Field Width"
        '
        'txtFieldWidth
        '
        Me.txtFieldWidth.Location = New System.Drawing.Point(109, 3)
        Me.txtFieldWidth.Maximum = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.txtFieldWidth.Minimum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.txtFieldWidth.Name = "txtFieldWidth"
        Me.txtFieldWidth.Size = New System.Drawing.Size(51, 20)
        Me.txtFieldWidth.TabIndex = 3
        Me.txtFieldWidth.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(163, 3)
        Me.Label2.Margin = New System.Windows.Forms.Padding(0, 3, 3, 3)
        Me.Label2.Name = "Label2"
        Me.Label2.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.Label2.Size = New System.Drawing.Size(18, 17)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "px"
        '
        'pnlFieldHeight
        '
        Me.pnlFieldHeight.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlFieldHeight.Controls.Add(Me.Label5)
        Me.pnlFieldHeight.Controls.Add(Me.txtNumLines)
        Me.pnlFieldHeight.Location = New System.Drawing.Point(3, 81)
        Me.pnlFieldHeight.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.pnlFieldHeight.Name = "pnlFieldHeight"
        Me.pnlFieldHeight.Size = New System.Drawing.Size(269, 27)
        Me.pnlFieldHeight.TabIndex = 4
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(3, 3)
        Me.Label5.Margin = New System.Windows.Forms.Padding(3)
        Me.Label5.Name = "Label5"
        Me.Label5.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.Label5.Size = New System.Drawing.Size(100, 21)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Field Height"
        '
        'txtNumLines
        '
        Me.txtNumLines.Location = New System.Drawing.Point(109, 3)
        Me.txtNumLines.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtNumLines.Name = "txtNumLines"
        Me.txtNumLines.Size = New System.Drawing.Size(51, 20)
        Me.txtNumLines.TabIndex = 3
        Me.txtNumLines.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'pnlRowSpan
        '
        Me.pnlRowSpan.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlRowSpan.Controls.Add(Me.Label3)
        Me.pnlRowSpan.Controls.Add(Me.txtRowSpan)
        Me.pnlRowSpan.Location = New System.Drawing.Point(3, 108)
        Me.pnlRowSpan.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.pnlRowSpan.Name = "pnlRowSpan"
        Me.pnlRowSpan.Size = New System.Drawing.Size(269, 27)
        Me.pnlRowSpan.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(3, 3)
        Me.Label3.Margin = New System.Windows.Forms.Padding(3)
        Me.Label3.Name = "Label3"
        Me.Label3.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.Label3.Size = New System.Drawing.Size(100, 21)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Row Span"
        '
        'txtRowSpan
        '
        Me.txtRowSpan.Location = New System.Drawing.Point(109, 3)
        Me.txtRowSpan.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.txtRowSpan.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtRowSpan.Name = "txtRowSpan"
        Me.txtRowSpan.Size = New System.Drawing.Size(51, 20)
        Me.txtRowSpan.TabIndex = 4
        Me.txtRowSpan.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'pnlColumnSpan
        '
        Me.pnlColumnSpan.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlColumnSpan.Controls.Add(Me.Label4)
        Me.pnlColumnSpan.Controls.Add(Me.txtColumnSpan)
        Me.pnlColumnSpan.Location = New System.Drawing.Point(3, 135)
        Me.pnlColumnSpan.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.pnlColumnSpan.Name = "pnlColumnSpan"
        Me.pnlColumnSpan.Size = New System.Drawing.Size(269, 27)
        Me.pnlColumnSpan.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(3, 3)
        Me.Label4.Margin = New System.Windows.Forms.Padding(3)
        Me.Label4.Name = "Label4"
        Me.Label4.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.Label4.Size = New System.Drawing.Size(100, 21)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Column Span"
        '
        'txtColumnSpan
        '
        Me.txtColumnSpan.Location = New System.Drawing.Point(109, 3)
        Me.txtColumnSpan.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.txtColumnSpan.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtColumnSpan.Name = "txtColumnSpan"
        Me.txtColumnSpan.Size = New System.Drawing.Size(51, 20)
        Me.txtColumnSpan.TabIndex = 4
        Me.txtColumnSpan.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'pnlLabelColor
        '
        Me.pnlLabelColor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlLabelColor.Controls.Add(Me.Label6)
        Me.pnlLabelColor.Controls.Add(Me.picTextColor)
        Me.pnlLabelColor.Location = New System.Drawing.Point(3, 162)
        Me.pnlLabelColor.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.pnlLabelColor.Name = "pnlLabelColor"
        Me.pnlLabelColor.Size = New System.Drawing.Size(269, 27)
        Me.pnlLabelColor.TabIndex = 6
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(3, 3)
        Me.Label6.Margin = New System.Windows.Forms.Padding(3)
        Me.Label6.Name = "Label6"
        Me.Label6.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.Label6.Size = New System.Drawing.Size(128, 21)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Label Color"
        '
        'picTextColor
        '
        Me.picTextColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picTextColor.Location = New System.Drawing.Point(137, 3)
        Me.picTextColor.Name = "picTextColor"
        Me.picTextColor.Size = New System.Drawing.Size(22, 22)
        Me.picTextColor.TabIndex = 2
        Me.picTextColor.TabStop = False
        '
        'pnlFieldColor
        '
        Me.pnlFieldColor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlFieldColor.Controls.Add(Me.Label7)
        Me.pnlFieldColor.Controls.Add(Me.picFieldColor)
        Me.pnlFieldColor.Location = New System.Drawing.Point(3, 189)
        Me.pnlFieldColor.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.pnlFieldColor.Name = "pnlFieldColor"
        Me.pnlFieldColor.Size = New System.Drawing.Size(269, 27)
        Me.pnlFieldColor.TabIndex = 7
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(3, 3)
        Me.Label7.Margin = New System.Windows.Forms.Padding(3)
        Me.Label7.Name = "Label7"
        Me.Label7.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.Label7.Size = New System.Drawing.Size(128, 21)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Field Color"
        '
        'picFieldColor
        '
        Me.picFieldColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picFieldColor.Location = New System.Drawing.Point(137, 3)
        Me.picFieldColor.Name = "picFieldColor"
        Me.picFieldColor.Size = New System.Drawing.Size(22, 22)
        Me.picFieldColor.TabIndex = 3
        Me.picFieldColor.TabStop = False
        '
        'pnlFieldTextColor
        '
        Me.pnlFieldTextColor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlFieldTextColor.Controls.Add(Me.Label8)
        Me.pnlFieldTextColor.Controls.Add(Me.picFieldTextColor)
        Me.pnlFieldTextColor.Location = New System.Drawing.Point(3, 216)
        Me.pnlFieldTextColor.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.pnlFieldTextColor.Name = "pnlFieldTextColor"
        Me.pnlFieldTextColor.Size = New System.Drawing.Size(269, 27)
        Me.pnlFieldTextColor.TabIndex = 8
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(3, 3)
        Me.Label8.Margin = New System.Windows.Forms.Padding(3)
        Me.Label8.Name = "Label8"
        Me.Label8.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.Label8.Size = New System.Drawing.Size(128, 21)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "Field Text Color"
        '
        'picFieldTextColor
        '
        Me.picFieldTextColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picFieldTextColor.Location = New System.Drawing.Point(137, 3)
        Me.picFieldTextColor.Name = "picFieldTextColor"
        Me.picFieldTextColor.Size = New System.Drawing.Size(22, 22)
        Me.picFieldTextColor.TabIndex = 3
        Me.picFieldTextColor.TabStop = False
        '
        'pnlFieldBackgroundColor
        '
        Me.pnlFieldBackgroundColor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlFieldBackgroundColor.Controls.Add(Me.Label10)
        Me.pnlFieldBackgroundColor.Controls.Add(Me.picFieldBackgroundColor)
        Me.pnlFieldBackgroundColor.Location = New System.Drawing.Point(3, 243)
        Me.pnlFieldBackgroundColor.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.pnlFieldBackgroundColor.Name = "pnlFieldBackgroundColor"
        Me.pnlFieldBackgroundColor.Size = New System.Drawing.Size(269, 27)
        Me.pnlFieldBackgroundColor.TabIndex = 10
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(3, 3)
        Me.Label10.Margin = New System.Windows.Forms.Padding(3)
        Me.Label10.Name = "Label10"
        Me.Label10.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.Label10.Size = New System.Drawing.Size(128, 21)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "Field Background Color"
        '
        'picFieldBackgroundColor
        '
        Me.picFieldBackgroundColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picFieldBackgroundColor.Location = New System.Drawing.Point(137, 3)
        Me.picFieldBackgroundColor.Name = "picFieldBackgroundColor"
        Me.picFieldBackgroundColor.Size = New System.Drawing.Size(22, 22)
        Me.picFieldBackgroundColor.TabIndex = 3
        Me.picFieldBackgroundColor.TabStop = False
        '
        'FlowLayoutPanel5
        '
        Me.FlowLayoutPanel5.Controls.Add(Me.btnOK)
        Me.FlowLayoutPanel5.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.FlowLayoutPanel5.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.FlowLayoutPanel5.Location = New System.Drawing.Point(0, 281)
        Me.FlowLayoutPanel5.Name = "FlowLayoutPanel5"
        Me.FlowLayoutPanel5.Size = New System.Drawing.Size(191, 27)
        Me.FlowLayoutPanel5.TabIndex = 1
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(113, 3)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "Close"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'FieldProperties
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(191, 308)
        Me.Controls.Add(Me.FlowLayoutPanel1)
        Me.Controls.Add(Me.FlowLayoutPanel5)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FieldProperties"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Field Properties"
        Me.TopMost = True
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.pnlLabelText.ResumeLayout(False)
        Me.pnlLabelText.PerformLayout()
        Me.pnlLabelFont.ResumeLayout(False)
        Me.pnlFieldWidth.ResumeLayout(False)
        Me.pnlFieldWidth.PerformLayout()
        CType(Me.txtFieldWidth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlFieldHeight.ResumeLayout(False)
        CType(Me.txtNumLines, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlRowSpan.ResumeLayout(False)
        CType(Me.txtRowSpan, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlColumnSpan.ResumeLayout(False)
        CType(Me.txtColumnSpan, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlLabelColor.ResumeLayout(False)
        CType(Me.picTextColor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlFieldColor.ResumeLayout(False)
        CType(Me.picFieldColor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlFieldTextColor.ResumeLayout(False)
        CType(Me.picFieldTextColor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlFieldBackgroundColor.ResumeLayout(False)
        CType(Me.picFieldBackgroundColor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FlowLayoutPanel5.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents pnlFieldWidth As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents pnlRowSpan As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents pnlColumnSpan As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents FlowLayoutPanel5 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents txtFieldWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtRowSpan As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtColumnSpan As System.Windows.Forms.NumericUpDown
    Friend WithEvents pnlFieldHeight As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtNumLines As System.Windows.Forms.NumericUpDown
    Friend WithEvents pnlLabelColor As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents pnlFieldColor As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents picTextColor As System.Windows.Forms.PictureBox
    Friend WithEvents picFieldColor As System.Windows.Forms.PictureBox
    Friend WithEvents pnlFieldTextColor As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents picFieldTextColor As System.Windows.Forms.PictureBox
    Friend WithEvents pnlLabelText As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtLabelText As System.Windows.Forms.TextBox
    Friend WithEvents pnlFieldBackgroundColor As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents picFieldBackgroundColor As System.Windows.Forms.PictureBox
    Friend WithEvents pnlLabelFont As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents btnLabelFont As System.Windows.Forms.Button
End Class
