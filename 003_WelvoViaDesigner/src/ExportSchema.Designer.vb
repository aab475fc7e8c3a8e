<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExportSchema
    Inherits WelvoVia.Designer.BaseDialog

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkExportMainEntities = New System.Windows.Forms.CheckBox()
        Me.chkExportLayouts = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtFileName = New System.Windows.Forms.TextBox()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkExportCustomEntities = New System.Windows.Forms.CheckBox()
        Me.chkCustomEntities = New System.Windows.Forms.CheckedListBox()
        Me.FlowLayoutPanel2 = New System.Windows.Forms.FlowLayoutPanel()
        Me.chkLayouts = New System.Windows.Forms.CheckedListBox()
        Me.chkExportACTScripts = New System.Windows.Forms.CheckBox()
        Me.chkExportTemplates = New System.Windows.Forms.CheckBox()
        Me.chkTemplates = New System.Windows.Forms.CheckedListBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkGlobalScripts = New System.Windows.Forms.CheckedListBox()
        Me.FlowLayoutPanel2.SuspendLayout
        Me.GroupBox1.SuspendLayout
        Me.SuspendLayout
        '
        'pnlFooter
        '
        Me.pnlFooter.Location = New System.Drawing.Point(0, 487)
        Me.pnlFooter.Size = New System.Drawing.Size(443, 25)
        '
        'Label1
        '
        Me.Label1.AutoSize = true
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(19, 50)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(324, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "This process will export your ACT! database schema to an XML file."
        '
        'chkExportMainEntities
        '
        Me.chkExportMainEntities.AutoSize = true
        Me.chkExportMainEntities.BackColor = System.Drawing.Color.Transparent
        Me.chkExportMainEntities.Location = New System.Drawing.Point(3, 96)
        Me.chkExportMainEntities.Name = "chkExportMainEntities"
        Me.chkExportMainEntities.Size = New System.Drawing.Size(384, 17)
        Me.chkExportMainEntities.TabIndex = 4
        Me.chkExportMainEntities.Text = "Do you want to export Contact, Company, Group and Opportunity schemas?"
        Me.chkExportMainEntities.UseVisualStyleBackColor = false
        '
        'chkExportLayouts
        '
        Me.chkExportLayouts.AutoSize = true
        Me.chkExportLayouts.BackColor = System.Drawing.Color.Transparent
        Me.chkExportLayouts.Location = New System.Drawing.Point(3, 119)
        Me.chkExportLayouts.Name = "chkExportLayouts"
        Me.chkExportLayouts.Size = New System.Drawing.Size(222, 17)
        Me.chkExportLayouts.TabIndex = 5
        Me.chkExportLayouts.Text = "Do you want to export your ACT! layouts?"
        Me.chkExportLayouts.UseVisualStyleBackColor = false
        '
        'Label2
        '
        Me.Label2.AutoSize = true
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(6, 18)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(49, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Filename"
        '
        'txtFileName
        '
        Me.txtFileName.Location = New System.Drawing.Point(71, 15)
        Me.txtFileName.Name = "txtFileName"
        Me.txtFileName.Size = New System.Drawing.Size(287, 20)
        Me.txtFileName.TabIndex = 7
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(364, 13)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(25, 23)
        Me.btnBrowse.TabIndex = 8
        Me.btnBrowse.Text = "..."
        Me.btnBrowse.UseVisualStyleBackColor = true
        '
        'txtDescription
        '
        Me.txtDescription.Location = New System.Drawing.Point(71, 41)
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(287, 20)
        Me.txtDescription.TabIndex = 9
        '
        'Label3
        '
        Me.Label3.AutoSize = true
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(6, 44)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(60, 13)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Description"
        '
        'chkExportCustomEntities
        '
        Me.chkExportCustomEntities.AutoSize = true
        Me.chkExportCustomEntities.BackColor = System.Drawing.Color.Transparent
        Me.chkExportCustomEntities.Checked = true
        Me.chkExportCustomEntities.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkExportCustomEntities.Location = New System.Drawing.Point(3, 3)
        Me.chkExportCustomEntities.Name = "chkExportCustomEntities"
        Me.chkExportCustomEntities.Size = New System.Drawing.Size(211, 17)
        Me.chkExportCustomEntities.TabIndex = 11
        Me.chkExportCustomEntities.Text = "Do you want to export Custom Entities?"
        Me.chkExportCustomEntities.UseVisualStyleBackColor = false
        '
        'chkCustomEntities
        '
        Me.chkCustomEntities.CheckOnClick = true
        Me.chkCustomEntities.FormattingEnabled = true
        Me.chkCustomEntities.Location = New System.Drawing.Point(3, 26)
        Me.chkCustomEntities.Name = "chkCustomEntities"
        Me.chkCustomEntities.Size = New System.Drawing.Size(342, 64)
        Me.chkCustomEntities.TabIndex = 13
        '
        'FlowLayoutPanel2
        '
        Me.FlowLayoutPanel2.AutoScroll = true
        Me.FlowLayoutPanel2.BackColor = System.Drawing.Color.Transparent
        Me.FlowLayoutPanel2.Controls.Add(Me.chkExportCustomEntities)
        Me.FlowLayoutPanel2.Controls.Add(Me.chkCustomEntities)
        Me.FlowLayoutPanel2.Controls.Add(Me.chkExportMainEntities)
        Me.FlowLayoutPanel2.Controls.Add(Me.chkExportLayouts)
        Me.FlowLayoutPanel2.Controls.Add(Me.chkLayouts)
        Me.FlowLayoutPanel2.Controls.Add(Me.chkExportACTScripts)
        Me.FlowLayoutPanel2.Controls.Add(Me.chkGlobalScripts)
        Me.FlowLayoutPanel2.Controls.Add(Me.chkExportTemplates)
        Me.FlowLayoutPanel2.Controls.Add(Me.chkTemplates)
        Me.FlowLayoutPanel2.Controls.Add(Me.GroupBox1)
        Me.FlowLayoutPanel2.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.FlowLayoutPanel2.Location = New System.Drawing.Point(17, 66)
        Me.FlowLayoutPanel2.Name = "FlowLayoutPanel2"
        Me.FlowLayoutPanel2.Size = New System.Drawing.Size(408, 415)
        Me.FlowLayoutPanel2.TabIndex = 14
        Me.FlowLayoutPanel2.WrapContents = false
        '
        'chkLayouts
        '
        Me.chkLayouts.CheckOnClick = true
        Me.chkLayouts.FormattingEnabled = true
        Me.chkLayouts.Location = New System.Drawing.Point(3, 142)
        Me.chkLayouts.Name = "chkLayouts"
        Me.chkLayouts.Size = New System.Drawing.Size(342, 64)
        Me.chkLayouts.TabIndex = 17
        Me.chkLayouts.Visible = false
        '
        'chkExportACTScripts
        '
        Me.chkExportACTScripts.AutoSize = true
        Me.chkExportACTScripts.Location = New System.Drawing.Point(3, 212)
        Me.chkExportACTScripts.Name = "chkExportACTScripts"
        Me.chkExportACTScripts.Size = New System.Drawing.Size(250, 17)
        Me.chkExportACTScripts.TabIndex = 14
        Me.chkExportACTScripts.Text = "Do you want to export your global ACT! scripts?"
        Me.chkExportACTScripts.UseVisualStyleBackColor = true
        '
        'chkExportTemplates
        '
        Me.chkExportTemplates.AutoSize = true
        Me.chkExportTemplates.BackColor = System.Drawing.Color.Transparent
        Me.chkExportTemplates.Location = New System.Drawing.Point(3, 305)
        Me.chkExportTemplates.Name = "chkExportTemplates"
        Me.chkExportTemplates.Size = New System.Drawing.Size(188, 17)
        Me.chkExportTemplates.TabIndex = 15
        Me.chkExportTemplates.Text = "Do you want to export Templates?"
        Me.chkExportTemplates.UseVisualStyleBackColor = false
        '
        'chkTemplates
        '
        Me.chkTemplates.CheckOnClick = true
        Me.chkTemplates.FormattingEnabled = true
        Me.chkTemplates.Location = New System.Drawing.Point(3, 328)
        Me.chkTemplates.Name = "chkTemplates"
        Me.chkTemplates.Size = New System.Drawing.Size(342, 64)
        Me.chkTemplates.TabIndex = 16
        Me.chkTemplates.Visible = false
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtFileName)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.txtDescription)
        Me.GroupBox1.Controls.Add(Me.btnBrowse)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 398)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(394, 66)
        Me.GroupBox1.TabIndex = 15
        Me.GroupBox1.TabStop = false
        Me.GroupBox1.Text = "File Details"
        '
        'chkGlobalScripts
        '
        Me.chkGlobalScripts.CheckOnClick = true
        Me.chkGlobalScripts.FormattingEnabled = true
        Me.chkGlobalScripts.Location = New System.Drawing.Point(3, 235)
        Me.chkGlobalScripts.Name = "chkGlobalScripts"
        Me.chkGlobalScripts.Size = New System.Drawing.Size(342, 64)
        Me.chkGlobalScripts.TabIndex = 18
        Me.chkGlobalScripts.Visible = false
        '
        'ExportSchema
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.BackgroundImage = My.Resources.Resources.Background
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(443, 512)
        Me.Controls.Add(Me.FlowLayoutPanel2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = false
        Me.MinimizeBox = false
        Me.Name = "ExportSchema"
        Me.ShowCancelButton = true
        Me.ShowOKButton = true
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Export Schema"
        Me.Title = "Export Schema"
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.FlowLayoutPanel2, 0)
        Me.Controls.SetChildIndex(Me.pnlFooter, 0)
        Me.FlowLayoutPanel2.ResumeLayout(false)
        Me.FlowLayoutPanel2.PerformLayout
        Me.GroupBox1.ResumeLayout(false)
        Me.GroupBox1.PerformLayout
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkExportMainEntities As System.Windows.Forms.CheckBox
    Friend WithEvents chkExportLayouts As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkExportCustomEntities As System.Windows.Forms.CheckBox
    Friend WithEvents chkCustomEntities As System.Windows.Forms.CheckedListBox
    Friend WithEvents FlowLayoutPanel2 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents chkExportACTScripts As System.Windows.Forms.CheckBox
    Friend WithEvents chkExportTemplates As System.Windows.Forms.CheckBox
    Friend WithEvents chkTemplates As System.Windows.Forms.CheckedListBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkLayouts As System.Windows.Forms.CheckedListBox
    Friend WithEvents chkGlobalScripts As System.Windows.Forms.CheckedListBox
End Class
