Imports Microsoft.VisualBasic.CompilerServices

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MergeWordToolbar
    Inherits System.Windows.Forms.Form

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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MergeWordToolbar))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboFieldType = New System.Windows.Forms.ComboBox()
        Me.cboFields = New System.Windows.Forms.ComboBox()
        Me.btnInsertField = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(1, 14)
        Me.Label1.Margin = New System.Windows.Forms.Padding(3, 6, 3, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(34, 13)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Table"
        '
        'cboFieldType
        '
        Me.cboFieldType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFieldType.FormattingEnabled = True
        Me.cboFieldType.Location = New System.Drawing.Point(40, 11)
        Me.cboFieldType.Name = "cboFieldType"
        Me.cboFieldType.Size = New System.Drawing.Size(198, 21)
        Me.cboFieldType.Sorted = True
        Me.cboFieldType.TabIndex = 9
        '
        'cboFields
        '
        Me.cboFields.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFields.FormattingEnabled = True
        Me.cboFields.Location = New System.Drawing.Point(40, 38)
        Me.cboFields.Name = "cboFields"
        Me.cboFields.Size = New System.Drawing.Size(198, 21)
        Me.cboFields.Sorted = True
        Me.cboFields.TabIndex = 11
        '
        'btnInsertField
        '
        Me.btnInsertField.Image = My.Resources.Resources.MailMergeInsertField
        Me.btnInsertField.Location = New System.Drawing.Point(376, 53)
        Me.btnInsertField.Name = "btnInsertField"
        Me.btnInsertField.Size = New System.Drawing.Size(60, 60)
        Me.btnInsertField.TabIndex = 12
        Me.ToolTip1.SetToolTip(Me.btnInsertField, "Inserts the currently selected field into Microsoft Word.")
        Me.btnInsertField.UseVisualStyleBackColor = True
        Me.btnInsertField.Visible = False
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnClose.Image = My.Resources.Resources.SaveBlackDisk
        Me.btnClose.Location = New System.Drawing.Point(266, 5)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(60, 60)
        Me.btnClose.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.btnClose, "Saves your current work and closes Microsoft Word.")
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnHelp
        '
        Me.btnHelp.Image = My.Resources.Resources.Help_and_Support_HiRes
        Me.btnHelp.Location = New System.Drawing.Point(332, 5)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(60, 60)
        Me.btnHelp.TabIndex = 8
        Me.ToolTip1.SetToolTip(Me.btnHelp, "Provides assistance with creating child tables in Microsoft Word")
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(1, 41)
        Me.Label2.Margin = New System.Windows.Forms.Padding(3, 6, 3, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(34, 13)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Fields"
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'MergeWordToolbar
        '
        Me.ClientSize = New System.Drawing.Size(394, 67)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.cboFields)
        Me.Controls.Add(Me.btnInsertField)
        Me.Controls.Add(Me.cboFieldType)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "MergeWordToolbar"
        Me.Text = "WelvoVia Designer Merge Fields"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboFieldType As System.Windows.Forms.ComboBox
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents cboFields As System.Windows.Forms.ComboBox
    Friend WithEvents btnInsertField As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
