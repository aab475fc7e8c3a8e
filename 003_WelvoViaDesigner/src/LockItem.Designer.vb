<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LockItem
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
        Me.lblSKU = New System.Windows.Forms.Label
        Me.txtSKU = New System.Windows.Forms.TextBox
        Me.lblCompany = New System.Windows.Forms.Label
        Me.txtCompany = New System.Windows.Forms.TextBox
        Me.lblName = New System.Windows.Forms.Label
        Me.txtName = New System.Windows.Forms.TextBox
        Me.lblPhone = New System.Windows.Forms.Label
        Me.txtPhone = New System.Windows.Forms.TextBox
        Me.lblWebsite = New System.Windows.Forms.Label
        Me.txtWebsite = New System.Windows.Forms.TextBox
        Me.lblPassword = New System.Windows.Forms.Label
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.lblVersion = New System.Windows.Forms.Label
        Me.txtVersion = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'lblSKU
        '
        Me.lblSKU.Location = New System.Drawing.Point(12, 55)
        Me.lblSKU.Size = New System.Drawing.Size(100, 20)
        Me.lblSKU.Text = "Product SKU:"
        Me.lblSKU.Name = "lblSKU"
        '
        'txtSKU
        '
        Me.txtSKU.Location = New System.Drawing.Point(116, 52)
        Me.txtSKU.Size = New System.Drawing.Size(252, 20)
        Me.txtSKU.Name = "txtSKU"
        '
        'lblCompany
        '
        Me.lblCompany.Location = New System.Drawing.Point(12, 85)
        Me.lblCompany.Size = New System.Drawing.Size(100, 20)
        Me.lblCompany.Text = "Company:"
        Me.lblCompany.Name = "lblCompany"
        '
        'txtCompany
        '
        Me.txtCompany.Location = New System.Drawing.Point(116, 82)
        Me.txtCompany.Size = New System.Drawing.Size(252, 20)
        Me.txtCompany.Name = "txtCompany"
        '
        'lblName
        '
        Me.lblName.Location = New System.Drawing.Point(12, 115)
        Me.lblName.Size = New System.Drawing.Size(100, 20)
        Me.lblName.Text = "Name:"
        Me.lblName.Name = "lblName"
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(116, 112)
        Me.txtName.Size = New System.Drawing.Size(252, 20)
        Me.txtName.Name = "txtName"
        '
        'lblPhone
        '
        Me.lblPhone.Location = New System.Drawing.Point(12, 145)
        Me.lblPhone.Size = New System.Drawing.Size(100, 20)
        Me.lblPhone.Text = "Phone:"
        Me.lblPhone.Name = "lblPhone"
        '
        'txtPhone
        '
        Me.txtPhone.Location = New System.Drawing.Point(116, 142)
        Me.txtPhone.Size = New System.Drawing.Size(252, 20)
        Me.txtPhone.Name = "txtPhone"
        '
        'lblWebsite
        '
        Me.lblWebsite.Location = New System.Drawing.Point(12, 175)
        Me.lblWebsite.Size = New System.Drawing.Size(100, 20)
        Me.lblWebsite.Text = "Web site:"
        Me.lblWebsite.Name = "lblWebsite"
        '
        'txtWebsite
        '
        Me.txtWebsite.Location = New System.Drawing.Point(116, 172)
        Me.txtWebsite.Size = New System.Drawing.Size(252, 20)
        Me.txtWebsite.Name = "txtWebsite"
        '
        'lblPassword
        '
        Me.lblPassword.Location = New System.Drawing.Point(12, 205)
        Me.lblPassword.Size = New System.Drawing.Size(100, 20)
        Me.lblPassword.Text = "Password:"
        Me.lblPassword.Name = "lblPassword"
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(116, 202)
        Me.txtPassword.Size = New System.Drawing.Size(252, 20)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.UseSystemPasswordChar = True
        '
        'lblVersion
        '
        Me.lblVersion.Location = New System.Drawing.Point(12, 235)
        Me.lblVersion.Size = New System.Drawing.Size(100, 20)
        Me.lblVersion.Text = "Version:"
        Me.lblVersion.Name = "lblVersion"
        '
        'txtVersion
        '
        Me.txtVersion.Location = New System.Drawing.Point(116, 232)
        Me.txtVersion.Size = New System.Drawing.Size(252, 20)
        Me.txtVersion.Name = "txtVersion"
        '
        'LockItem
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(380, 310)
        Me.Controls.Add(Me.txtVersion)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.lblPassword)
        Me.Controls.Add(Me.txtWebsite)
        Me.Controls.Add(Me.lblWebsite)
        Me.Controls.Add(Me.txtPhone)
        Me.Controls.Add(Me.lblPhone)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.txtCompany)
        Me.Controls.Add(Me.lblCompany)
        Me.Controls.Add(Me.txtSKU)
        Me.Controls.Add(Me.lblSKU)
        Me.Name = "LockItem"
        Me.Text = "Lock Item"
        Me.Title = "Lock Item"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblSKU As System.Windows.Forms.Label
    Friend WithEvents txtSKU As System.Windows.Forms.TextBox
    Friend WithEvents lblCompany As System.Windows.Forms.Label
    Friend WithEvents txtCompany As System.Windows.Forms.TextBox
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents lblPhone As System.Windows.Forms.Label
    Friend WithEvents txtPhone As System.Windows.Forms.TextBox
    Friend WithEvents lblWebsite As System.Windows.Forms.Label
    Friend WithEvents txtWebsite As System.Windows.Forms.TextBox
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents txtVersion As System.Windows.Forms.TextBox
End Class
