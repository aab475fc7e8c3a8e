<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FieldWizard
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
        Me.lblName = New System.Windows.Forms.Label
        Me.txtName = New System.Windows.Forms.TextBox
        Me.lblType = New System.Windows.Forms.Label
        Me.cboType = New System.Windows.Forms.ComboBox
        Me.lblLength = New System.Windows.Forms.Label
        Me.nudLength = New System.Windows.Forms.NumericUpDown
        Me.lblPickList = New System.Windows.Forms.Label
        Me.cboPickList = New System.Windows.Forms.ComboBox
        Me.lblPickListItems = New System.Windows.Forms.Label
        Me.txtPickListItems = New System.Windows.Forms.TextBox
        Me.chkLimitToList = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'lblName
        '
        Me.lblName.Location = New System.Drawing.Point(12, 55)
        Me.lblName.Size = New System.Drawing.Size(100, 20)
        Me.lblName.Text = "Field name:"
        Me.lblName.Name = "lblName"
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(116, 52)
        Me.txtName.Size = New System.Drawing.Size(252, 20)
        Me.txtName.Name = "txtName"
        '
        'lblType
        '
        Me.lblType.Location = New System.Drawing.Point(12, 85)
        Me.lblType.Size = New System.Drawing.Size(100, 20)
        Me.lblType.Text = "Type:"
        Me.lblType.Name = "lblType"
        '
        'cboType
        '
        Me.cboType.Location = New System.Drawing.Point(116, 82)
        Me.cboType.Size = New System.Drawing.Size(252, 21)
        Me.cboType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboType.Name = "cboType"
        '
        'lblLength
        '
        Me.lblLength.Location = New System.Drawing.Point(12, 115)
        Me.lblLength.Size = New System.Drawing.Size(100, 20)
        Me.lblLength.Text = "Length:"
        Me.lblLength.Name = "lblLength"
        '
        'nudLength
        '
        Me.nudLength.Location = New System.Drawing.Point(116, 112)
        Me.nudLength.Size = New System.Drawing.Size(80, 20)
        Me.nudLength.Minimum = New Decimal(1)
        Me.nudLength.Maximum = New Decimal(4000)
        Me.nudLength.Value = New Decimal(50)
        Me.nudLength.Name = "nudLength"
        '
        'lblPickList
        '
        Me.lblPickList.Location = New System.Drawing.Point(12, 145)
        Me.lblPickList.Size = New System.Drawing.Size(100, 20)
        Me.lblPickList.Text = "Pick list:"
        Me.lblPickList.Name = "lblPickList"
        '
        'cboPickList
        '
        Me.cboPickList.Location = New System.Drawing.Point(116, 142)
        Me.cboPickList.Size = New System.Drawing.Size(252, 21)
        Me.cboPickList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
        Me.cboPickList.Name = "cboPickList"
        '
        'lblPickListItems
        '
        Me.lblPickListItems.Location = New System.Drawing.Point(12, 175)
        Me.lblPickListItems.Size = New System.Drawing.Size(100, 40)
        Me.lblPickListItems.Text = "Items of a new pick list (one a line):"
        Me.lblPickListItems.Name = "lblPickListItems"
        '
        'txtPickListItems
        '
        Me.txtPickListItems.Location = New System.Drawing.Point(116, 172)
        Me.txtPickListItems.Size = New System.Drawing.Size(252, 70)
        Me.txtPickListItems.Multiline = True
        Me.txtPickListItems.AcceptsReturn = True
        Me.txtPickListItems.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtPickListItems.Name = "txtPickListItems"
        '
        'chkLimitToList
        '
        Me.chkLimitToList.Location = New System.Drawing.Point(116, 248)
        Me.chkLimitToList.Size = New System.Drawing.Size(252, 24)
        Me.chkLimitToList.Text = "Limit to the list"
        Me.chkLimitToList.Name = "chkLimitToList"
        '
        'FieldWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(380, 320)
        Me.Controls.Add(Me.chkLimitToList)
        Me.Controls.Add(Me.txtPickListItems)
        Me.Controls.Add(Me.lblPickListItems)
        Me.Controls.Add(Me.cboPickList)
        Me.Controls.Add(Me.lblPickList)
        Me.Controls.Add(Me.nudLength)
        Me.Controls.Add(Me.lblLength)
        Me.Controls.Add(Me.cboType)
        Me.Controls.Add(Me.lblType)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.lblName)
        Me.Name = "FieldWizard"
        Me.Text = "Custom Field"
        Me.Title = "Custom Field"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents cboType As System.Windows.Forms.ComboBox
    Friend WithEvents lblLength As System.Windows.Forms.Label
    Friend WithEvents nudLength As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblPickList As System.Windows.Forms.Label
    Friend WithEvents cboPickList As System.Windows.Forms.ComboBox
    Friend WithEvents lblPickListItems As System.Windows.Forms.Label
    Friend WithEvents txtPickListItems As System.Windows.Forms.TextBox
    Friend WithEvents chkLimitToList As System.Windows.Forms.CheckBox
End Class
