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
        'LockItem
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(380, 160)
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
End Class
