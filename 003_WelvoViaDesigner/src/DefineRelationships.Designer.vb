<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DefineRelationships
    Inherits BaseDialog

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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lstRelationships = New System.Windows.Forms.ListBox
        Me.lblName = New System.Windows.Forms.Label
        Me.txtName = New System.Windows.Forms.TextBox
        Me.lblParent = New System.Windows.Forms.Label
        Me.cboParent = New System.Windows.Forms.ComboBox
        Me.lblKeyField = New System.Windows.Forms.Label
        Me.cboKeyField = New System.Windows.Forms.ComboBox
        Me.lblDisplayField = New System.Windows.Forms.Label
        Me.cboDisplayField = New System.Windows.Forms.ComboBox
        Me.lblScreen = New System.Windows.Forms.Label
        Me.cboScreen = New System.Windows.Forms.ComboBox
        Me.lnkAddRelationship = New System.Windows.Forms.LinkLabel
        Me.lnkSaveRelationship = New System.Windows.Forms.LinkLabel
        Me.lnkDeleteRelationship = New System.Windows.Forms.LinkLabel
        Me.SuspendLayout()
        '
        'lstRelationships
        '
        Me.lstRelationships.Location = New System.Drawing.Point(12, 52)
        Me.lstRelationships.Size = New System.Drawing.Size(396, 108)
        Me.lstRelationships.Name = "lstRelationships"
        '
        'lblName
        '
        Me.lblName.Location = New System.Drawing.Point(12, 168)
        Me.lblName.Size = New System.Drawing.Size(90, 20)
        Me.lblName.Text = "Name:"
        Me.lblName.Name = "lblName"
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(104, 165)
        Me.txtName.Size = New System.Drawing.Size(304, 20)
        Me.txtName.Name = "txtName"
        '
        'lblParent
        '
        Me.lblParent.Location = New System.Drawing.Point(12, 194)
        Me.lblParent.Size = New System.Drawing.Size(90, 20)
        Me.lblParent.Text = "Parent table:"
        Me.lblParent.Name = "lblParent"
        '
        'cboParent
        '
        Me.cboParent.Location = New System.Drawing.Point(104, 191)
        Me.cboParent.Size = New System.Drawing.Size(304, 21)
        Me.cboParent.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboParent.Name = "cboParent"
        '
        'lblKeyField
        '
        Me.lblKeyField.Location = New System.Drawing.Point(12, 221)
        Me.lblKeyField.Size = New System.Drawing.Size(90, 20)
        Me.lblKeyField.Text = "Key field:"
        Me.lblKeyField.Name = "lblKeyField"
        '
        'cboKeyField
        '
        Me.cboKeyField.Location = New System.Drawing.Point(104, 218)
        Me.cboKeyField.Size = New System.Drawing.Size(304, 21)
        Me.cboKeyField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
        Me.cboKeyField.Name = "cboKeyField"
        '
        'lblDisplayField
        '
        Me.lblDisplayField.Location = New System.Drawing.Point(12, 248)
        Me.lblDisplayField.Size = New System.Drawing.Size(90, 20)
        Me.lblDisplayField.Text = "Display field:"
        Me.lblDisplayField.Name = "lblDisplayField"
        '
        'cboDisplayField
        '
        Me.cboDisplayField.Location = New System.Drawing.Point(104, 245)
        Me.cboDisplayField.Size = New System.Drawing.Size(304, 21)
        Me.cboDisplayField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
        Me.cboDisplayField.Name = "cboDisplayField"
        '
        'lblScreen
        '
        Me.lblScreen.Location = New System.Drawing.Point(12, 275)
        Me.lblScreen.Size = New System.Drawing.Size(90, 20)
        Me.lblScreen.Text = "Screen:"
        Me.lblScreen.Name = "lblScreen"
        '
        'cboScreen
        '
        Me.cboScreen.Location = New System.Drawing.Point(104, 272)
        Me.cboScreen.Size = New System.Drawing.Size(304, 21)
        Me.cboScreen.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
        Me.cboScreen.Name = "cboScreen"
        '
        'lnkAddRelationship
        '
        Me.lnkAddRelationship.Location = New System.Drawing.Point(12, 302)
        Me.lnkAddRelationship.Size = New System.Drawing.Size(120, 20)
        Me.lnkAddRelationship.Text = "Add Relationship"
        Me.lnkAddRelationship.Name = "lnkAddRelationship"
        '
        'lnkSaveRelationship
        '
        Me.lnkSaveRelationship.Location = New System.Drawing.Point(140, 302)
        Me.lnkSaveRelationship.Size = New System.Drawing.Size(120, 20)
        Me.lnkSaveRelationship.Text = "Save Relationship"
        Me.lnkSaveRelationship.Name = "lnkSaveRelationship"
        '
        'lnkDeleteRelationship
        '
        Me.lnkDeleteRelationship.Location = New System.Drawing.Point(268, 302)
        Me.lnkDeleteRelationship.Size = New System.Drawing.Size(130, 20)
        Me.lnkDeleteRelationship.Text = "Delete Relationship"
        Me.lnkDeleteRelationship.Name = "lnkDeleteRelationship"
        '
        'DefineRelationships
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(420, 370)
        Me.Controls.Add(Me.lnkDeleteRelationship)
        Me.Controls.Add(Me.lnkSaveRelationship)
        Me.Controls.Add(Me.lnkAddRelationship)
        Me.Controls.Add(Me.cboScreen)
        Me.Controls.Add(Me.lblScreen)
        Me.Controls.Add(Me.cboDisplayField)
        Me.Controls.Add(Me.lblDisplayField)
        Me.Controls.Add(Me.cboKeyField)
        Me.Controls.Add(Me.lblKeyField)
        Me.Controls.Add(Me.cboParent)
        Me.Controls.Add(Me.lblParent)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.lstRelationships)
        Me.Name = "DefineRelationships"
        Me.Text = "Define Relationships"
        Me.Title = "Define Relationships"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstRelationships As System.Windows.Forms.ListBox
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents lblParent As System.Windows.Forms.Label
    Friend WithEvents cboParent As System.Windows.Forms.ComboBox
    Friend WithEvents lblKeyField As System.Windows.Forms.Label
    Friend WithEvents cboKeyField As System.Windows.Forms.ComboBox
    Friend WithEvents lblDisplayField As System.Windows.Forms.Label
    Friend WithEvents cboDisplayField As System.Windows.Forms.ComboBox
    Friend WithEvents lblScreen As System.Windows.Forms.Label
    Friend WithEvents cboScreen As System.Windows.Forms.ComboBox
    Friend WithEvents lnkAddRelationship As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkSaveRelationship As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkDeleteRelationship As System.Windows.Forms.LinkLabel
End Class
