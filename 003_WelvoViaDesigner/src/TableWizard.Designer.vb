<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TableWizard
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
        Me.lblDisplayName = New System.Windows.Forms.Label
        Me.txtDisplayName = New System.Windows.Forms.TextBox
        Me.chkContact = New System.Windows.Forms.CheckBox
        Me.chkCompany = New System.Windows.Forms.CheckBox
        Me.chkGroup = New System.Windows.Forms.CheckBox
        Me.chkOpportunity = New System.Windows.Forms.CheckBox
        Me.chkShowInLookupMenu = New System.Windows.Forms.CheckBox
        Me.chkShowListView = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'lblName
        '
        Me.lblName.Location = New System.Drawing.Point(12, 55)
        Me.lblName.Size = New System.Drawing.Size(100, 20)
        Me.lblName.Text = "Table name:"
        Me.lblName.Name = "lblName"
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(116, 52)
        Me.txtName.Size = New System.Drawing.Size(252, 20)
        Me.txtName.Name = "txtName"
        '
        'lblDisplayName
        '
        Me.lblDisplayName.Location = New System.Drawing.Point(12, 85)
        Me.lblDisplayName.Size = New System.Drawing.Size(100, 20)
        Me.lblDisplayName.Text = "Display name:"
        Me.lblDisplayName.Name = "lblDisplayName"
        '
        'txtDisplayName
        '
        Me.txtDisplayName.Location = New System.Drawing.Point(116, 82)
        Me.txtDisplayName.Size = New System.Drawing.Size(252, 20)
        Me.txtDisplayName.Name = "txtDisplayName"
        '
        'chkContact
        '
        Me.chkContact.Location = New System.Drawing.Point(116, 110)
        Me.chkContact.Size = New System.Drawing.Size(80, 24)
        Me.chkContact.Text = "Contact"
        Me.chkContact.Checked = True
        Me.chkContact.Name = "chkContact"
        '
        'chkCompany
        '
        Me.chkCompany.Location = New System.Drawing.Point(200, 110)
        Me.chkCompany.Size = New System.Drawing.Size(80, 24)
        Me.chkCompany.Text = "Company"
        Me.chkCompany.Name = "chkCompany"
        '
        'chkGroup
        '
        Me.chkGroup.Location = New System.Drawing.Point(284, 110)
        Me.chkGroup.Size = New System.Drawing.Size(80, 24)
        Me.chkGroup.Text = "Group"
        Me.chkGroup.Name = "chkGroup"
        '
        'chkOpportunity
        '
        Me.chkOpportunity.Location = New System.Drawing.Point(116, 134)
        Me.chkOpportunity.Size = New System.Drawing.Size(100, 24)
        Me.chkOpportunity.Text = "Opportunity"
        Me.chkOpportunity.Name = "chkOpportunity"
        '
        'chkShowInLookupMenu
        '
        Me.chkShowInLookupMenu.Location = New System.Drawing.Point(116, 164)
        Me.chkShowInLookupMenu.Size = New System.Drawing.Size(252, 24)
        Me.chkShowInLookupMenu.Text = "Show in the Lookup menu"
        Me.chkShowInLookupMenu.Name = "chkShowInLookupMenu"
        '
        'chkShowListView
        '
        Me.chkShowListView.Location = New System.Drawing.Point(116, 188)
        Me.chkShowListView.Size = New System.Drawing.Size(252, 24)
        Me.chkShowListView.Text = "Show a list view in the View menu"
        Me.chkShowListView.Name = "chkShowListView"
        '
        'TableWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(380, 270)
        Me.Controls.Add(Me.chkShowListView)
        Me.Controls.Add(Me.chkShowInLookupMenu)
        Me.Controls.Add(Me.chkOpportunity)
        Me.Controls.Add(Me.chkGroup)
        Me.Controls.Add(Me.chkCompany)
        Me.Controls.Add(Me.chkContact)
        Me.Controls.Add(Me.txtDisplayName)
        Me.Controls.Add(Me.lblDisplayName)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.lblName)
        Me.Name = "TableWizard"
        Me.Text = "Custom Table"
        Me.Title = "Custom Table"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents lblDisplayName As System.Windows.Forms.Label
    Friend WithEvents txtDisplayName As System.Windows.Forms.TextBox
    Friend WithEvents chkContact As System.Windows.Forms.CheckBox
    Friend WithEvents chkCompany As System.Windows.Forms.CheckBox
    Friend WithEvents chkGroup As System.Windows.Forms.CheckBox
    Friend WithEvents chkOpportunity As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowInLookupMenu As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowListView As System.Windows.Forms.CheckBox
End Class
