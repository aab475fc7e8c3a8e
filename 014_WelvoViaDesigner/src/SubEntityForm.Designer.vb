<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SubEntityForm
    Inherits WelvoVia.Designer.BaseDialog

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
        Me.pnlDesigner = New System.Windows.Forms.Panel()
        Me.btnAddText = New System.Windows.Forms.Button()
        Me.btnEditScript = New System.Windows.Forms.Button()
        Me.btnAddImage = New System.Windows.Forms.Button()
        Me.gbBackgroundColor = New System.Windows.Forms.GroupBox()
        Me.picBackgroundColor = New System.Windows.Forms.PictureBox()
        Me.btnFieldProperties = New System.Windows.Forms.Button()
        Me.btnAddField = New System.Windows.Forms.Button()
        Me.btnRemoveField = New System.Windows.Forms.Button()
        Me.btnFieldRight = New System.Windows.Forms.Button()
        Me.btnFieldLeft = New System.Windows.Forms.Button()
        Me.btnFieldUp = New System.Windows.Forms.Button()
        Me.btnFieldDown = New System.Windows.Forms.Button()
        Me.lnkSaveMetadata = New System.Windows.Forms.LinkLabel()
        Me.btnDesignMode = New System.Windows.Forms.Button()
        Me.Table = New System.Windows.Forms.TableLayoutPanel()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.chkGridlines = New System.Windows.Forms.CheckBox()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.pnlFooter.SuspendLayout()
        Me.pnlDesigner.SuspendLayout()
        Me.gbBackgroundColor.SuspendLayout()
        CType(Me.picBackgroundColor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlFooter
        '
        Me.pnlFooter.Controls.Add(Me.btnHelp)
        Me.pnlFooter.Controls.Add(Me.chkGridlines)
        Me.pnlFooter.Controls.Add(Me.btnDesignMode)
        Me.pnlFooter.Controls.SetChildIndex(Me.btnDesignMode, 0)
        Me.pnlFooter.Controls.SetChildIndex(Me.chkGridlines, 0)
        Me.pnlFooter.Controls.SetChildIndex(Me.btnHelp, 0)
        '
        'pnlDesigner
        '
        Me.pnlDesigner.BackColor = System.Drawing.Color.CornflowerBlue
        Me.pnlDesigner.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlDesigner.Controls.Add(Me.btnAddText)
        Me.pnlDesigner.Controls.Add(Me.btnEditScript)
        Me.pnlDesigner.Controls.Add(Me.btnAddImage)
        Me.pnlDesigner.Controls.Add(Me.gbBackgroundColor)
        Me.pnlDesigner.Controls.Add(Me.btnFieldProperties)
        Me.pnlDesigner.Controls.Add(Me.btnAddField)
        Me.pnlDesigner.Controls.Add(Me.btnRemoveField)
        Me.pnlDesigner.Controls.Add(Me.btnFieldRight)
        Me.pnlDesigner.Controls.Add(Me.btnFieldLeft)
        Me.pnlDesigner.Controls.Add(Me.btnFieldUp)
        Me.pnlDesigner.Controls.Add(Me.btnFieldDown)
        Me.pnlDesigner.Controls.Add(Me.lnkSaveMetadata)
        Me.pnlDesigner.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlDesigner.Location = New System.Drawing.Point(385, 36)
        Me.pnlDesigner.Name = "pnlDesigner"
        Me.pnlDesigner.Size = New System.Drawing.Size(100, 308)
        Me.pnlDesigner.TabIndex = 2
        Me.pnlDesigner.Visible = False
        '
        'btnAddText
        '
        Me.btnAddText.Image = My.Resources.Resources.button_text
        Me.btnAddText.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnAddText.Location = New System.Drawing.Point(16, 177)
        Me.btnAddText.Name = "btnAddText"
        Me.btnAddText.Size = New System.Drawing.Size(75, 43)
        Me.btnAddText.TabIndex = 17
        Me.btnAddText.Text = "Add Text"
        Me.btnAddText.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnAddText.UseVisualStyleBackColor = True
        '
        'btnEditScript
        '
        Me.btnEditScript.Image = My.Resources.Resources.EditDocument
        Me.btnEditScript.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnEditScript.Location = New System.Drawing.Point(16, 306)
        Me.btnEditScript.Name = "btnEditScript"
        Me.btnEditScript.Size = New System.Drawing.Size(75, 38)
        Me.btnEditScript.TabIndex = 16
        Me.btnEditScript.Text = "Script Editor"
        Me.btnEditScript.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.btnEditScript, "Modify Scripting")
        Me.btnEditScript.UseVisualStyleBackColor = True
        '
        'btnAddImage
        '
        Me.btnAddImage.Image = My.Resources.Resources.button_picture
        Me.btnAddImage.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnAddImage.Location = New System.Drawing.Point(16, 136)
        Me.btnAddImage.Name = "btnAddImage"
        Me.btnAddImage.Size = New System.Drawing.Size(75, 43)
        Me.btnAddImage.TabIndex = 13
        Me.btnAddImage.Text = "Add Image"
        Me.btnAddImage.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.btnAddImage, "Insert a Static Picture")
        Me.btnAddImage.UseVisualStyleBackColor = True
        '
        'gbBackgroundColor
        '
        Me.gbBackgroundColor.Controls.Add(Me.picBackgroundColor)
        Me.gbBackgroundColor.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.gbBackgroundColor.Location = New System.Drawing.Point(0, 259)
        Me.gbBackgroundColor.Name = "gbBackgroundColor"
        Me.gbBackgroundColor.Size = New System.Drawing.Size(98, 47)
        Me.gbBackgroundColor.TabIndex = 12
        Me.gbBackgroundColor.TabStop = False
        Me.gbBackgroundColor.Text = "Screen Color"
        '
        'picBackgroundColor
        '
        Me.picBackgroundColor.BackColor = System.Drawing.SystemColors.Control
        Me.picBackgroundColor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picBackgroundColor.Location = New System.Drawing.Point(3, 16)
        Me.picBackgroundColor.Name = "picBackgroundColor"
        Me.picBackgroundColor.Size = New System.Drawing.Size(92, 28)
        Me.picBackgroundColor.TabIndex = 11
        Me.picBackgroundColor.TabStop = False
        '
        'btnFieldProperties
        '
        Me.btnFieldProperties.Enabled = False
        Me.btnFieldProperties.Image = My.Resources.Resources.Pen4
        Me.btnFieldProperties.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnFieldProperties.Location = New System.Drawing.Point(16, 226)
        Me.btnFieldProperties.Name = "btnFieldProperties"
        Me.btnFieldProperties.Size = New System.Drawing.Size(75, 38)
        Me.btnFieldProperties.TabIndex = 9
        Me.btnFieldProperties.Text = "Properties"
        Me.btnFieldProperties.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.btnFieldProperties, "Edit Field Properties")
        Me.btnFieldProperties.UseVisualStyleBackColor = True
        '
        'btnAddField
        '
        Me.btnAddField.Image = My.Resources.Resources.Plus
        Me.btnAddField.Location = New System.Drawing.Point(16, 95)
        Me.btnAddField.Name = "btnAddField"
        Me.btnAddField.Size = New System.Drawing.Size(75, 43)
        Me.btnAddField.TabIndex = 7
        Me.btnAddField.Text = "Add Field"
        Me.btnAddField.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnAddField.UseVisualStyleBackColor = True
        '
        'btnRemoveField
        '
        Me.btnRemoveField.Enabled = False
        Me.btnRemoveField.Image = My.Resources.Resources.Delete
        Me.btnRemoveField.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnRemoveField.Location = New System.Drawing.Point(16, 262)
        Me.btnRemoveField.Name = "btnRemoveField"
        Me.btnRemoveField.Size = New System.Drawing.Size(75, 38)
        Me.btnRemoveField.TabIndex = 6
        Me.btnRemoveField.Text = "Remove"
        Me.btnRemoveField.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.btnRemoveField, "Remove Selected Field From the Screen")
        Me.btnRemoveField.UseVisualStyleBackColor = True
        '
        'btnFieldRight
        '
        Me.btnFieldRight.Enabled = False
        Me.btnFieldRight.Image = My.Resources.Resources.ArrowRight
        Me.btnFieldRight.Location = New System.Drawing.Point(56, 32)
        Me.btnFieldRight.Name = "btnFieldRight"
        Me.btnFieldRight.Size = New System.Drawing.Size(40, 23)
        Me.btnFieldRight.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.btnFieldRight, "Shortcut (Use the arrow keys on your keyboard)")
        Me.btnFieldRight.UseVisualStyleBackColor = True
        '
        'btnFieldLeft
        '
        Me.btnFieldLeft.Enabled = False
        Me.btnFieldLeft.Image = My.Resources.Resources.ArrowLeft
        Me.btnFieldLeft.Location = New System.Drawing.Point(8, 32)
        Me.btnFieldLeft.Name = "btnFieldLeft"
        Me.btnFieldLeft.Size = New System.Drawing.Size(40, 23)
        Me.btnFieldLeft.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.btnFieldLeft, "Shortcut (Use the arrow keys on your keyboard)")
        Me.btnFieldLeft.UseVisualStyleBackColor = True
        '
        'btnFieldUp
        '
        Me.btnFieldUp.Enabled = False
        Me.btnFieldUp.Image = My.Resources.Resources.ArrowUp
        Me.btnFieldUp.Location = New System.Drawing.Point(32, 8)
        Me.btnFieldUp.Name = "btnFieldUp"
        Me.btnFieldUp.Size = New System.Drawing.Size(40, 23)
        Me.btnFieldUp.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.btnFieldUp, "Shortcut (Use the arrow keys on your keyboard)")
        Me.btnFieldUp.UseVisualStyleBackColor = True
        '
        'btnFieldDown
        '
        Me.btnFieldDown.Enabled = False
        Me.btnFieldDown.Image = My.Resources.Resources.ArrowDown
        Me.btnFieldDown.Location = New System.Drawing.Point(32, 56)
        Me.btnFieldDown.Name = "btnFieldDown"
        Me.btnFieldDown.Size = New System.Drawing.Size(40, 23)
        Me.btnFieldDown.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.btnFieldDown, "Shortcut (Use the arrow keys on your keyboard)")
        Me.btnFieldDown.UseVisualStyleBackColor = True
        '
        'lnkSaveMetadata
        '
        Me.lnkSaveMetadata.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lnkSaveMetadata.AutoSize = True
        Me.lnkSaveMetadata.Location = New System.Drawing.Point(18, 243)
        Me.lnkSaveMetadata.Name = "lnkSaveMetadata"
        Me.lnkSaveMetadata.Size = New System.Drawing.Size(69, 13)
        Me.lnkSaveMetadata.TabIndex = 15
        Me.lnkSaveMetadata.TabStop = True
        Me.lnkSaveMetadata.Text = "Save Screen"
        '
        'btnDesignMode
        '
        Me.btnDesignMode.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDesignMode.Location = New System.Drawing.Point(245, 0)
        Me.btnDesignMode.Name = "btnDesignMode"
        Me.btnDesignMode.Size = New System.Drawing.Size(75, 23)
        Me.btnDesignMode.TabIndex = 2
        Me.btnDesignMode.Text = "Designer"
        Me.btnDesignMode.UseVisualStyleBackColor = True
        Me.btnDesignMode.Visible = False
        '
        'Table
        '
        Me.Table.AutoScroll = True
        Me.Table.BackColor = System.Drawing.SystemColors.Control
        Me.Table.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.Table.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Table.Location = New System.Drawing.Point(0, 36)
        Me.Table.Name = "Table"
        Me.Table.Size = New System.Drawing.Size(385, 308)
        Me.Table.TabIndex = 6
        '
        'chkGridlines
        '
        Me.chkGridlines.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkGridlines.AutoSize = True
        Me.chkGridlines.Location = New System.Drawing.Point(143, 4)
        Me.chkGridlines.Name = "chkGridlines"
        Me.chkGridlines.Size = New System.Drawing.Size(96, 17)
        Me.chkGridlines.TabIndex = 3
        Me.chkGridlines.Text = "Show Gridlines"
        Me.chkGridlines.UseVisualStyleBackColor = True
        '
        'btnHelp
        '
        Me.btnHelp.Image = My.Resources.Resources.Help_and_Support
        Me.btnHelp.Location = New System.Drawing.Point(1, 0)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(22, 23)
        Me.btnHelp.TabIndex = 4
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'SubEntityForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(485, 369)
        Me.Controls.Add(Me.Table)
        Me.Controls.Add(Me.pnlDesigner)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Name = "SubEntityForm"
        Me.ShowCancelButton = True
        Me.ShowOKButton = True
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Controls.SetChildIndex(Me.pnlFooter, 0)
        Me.Controls.SetChildIndex(Me.pnlDesigner, 0)
        Me.Controls.SetChildIndex(Me.Table, 0)
        Me.pnlFooter.ResumeLayout(False)
        Me.pnlFooter.PerformLayout()
        Me.pnlDesigner.ResumeLayout(False)
        Me.pnlDesigner.PerformLayout()
        Me.gbBackgroundColor.ResumeLayout(False)
        CType(Me.picBackgroundColor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlDesigner As System.Windows.Forms.Panel
    Friend WithEvents btnFieldDown As System.Windows.Forms.Button
    Friend WithEvents btnFieldUp As System.Windows.Forms.Button
    Friend WithEvents btnFieldRight As System.Windows.Forms.Button
    Friend WithEvents btnFieldLeft As System.Windows.Forms.Button
    Friend WithEvents btnRemoveField As System.Windows.Forms.Button
    Friend WithEvents btnAddField As System.Windows.Forms.Button
    Friend WithEvents btnDesignMode As System.Windows.Forms.Button
    Friend WithEvents btnFieldProperties As System.Windows.Forms.Button
    Friend WithEvents picBackgroundColor As System.Windows.Forms.PictureBox
    Friend WithEvents gbBackgroundColor As System.Windows.Forms.GroupBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnAddImage As System.Windows.Forms.Button
    Public WithEvents Table As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lnkSaveMetadata As System.Windows.Forms.LinkLabel
    Friend WithEvents btnEditScript As System.Windows.Forms.Button
    Friend WithEvents chkGridlines As System.Windows.Forms.CheckBox
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents btnAddText As System.Windows.Forms.Button

End Class
