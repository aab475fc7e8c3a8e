<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReplaceField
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
        Me.cboField = New System.Windows.Forms.ComboBox
        Me.txtValue = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'cboField
        '
        Me.cboField.Location = New System.Drawing.Point(12, 52)
        Me.cboField.Size = New System.Drawing.Size(396, 21)
        Me.cboField.Name = "cboField"
        '
        'txtValue
        '
        Me.txtValue.Location = New System.Drawing.Point(12, 80)
        Me.txtValue.Size = New System.Drawing.Size(396, 20)
        Me.txtValue.Name = "txtValue"
        '
        'ReplaceField
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(420, 200)
        Me.Controls.Add(Me.txtValue)
        Me.Controls.Add(Me.cboField)
        Me.Name = "ReplaceField"
        Me.Text = "Replace Field Values"
        Me.Title = "Replace Field Values"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cboField As System.Windows.Forms.ComboBox
    Friend WithEvents txtValue As System.Windows.Forms.TextBox
End Class
