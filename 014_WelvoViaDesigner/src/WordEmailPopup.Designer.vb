<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WordEmailPopup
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
        Me.lblEmailField = New System.Windows.Forms.Label
        Me.cboEmailField = New System.Windows.Forms.ComboBox
        Me.lblSubject = New System.Windows.Forms.Label
        Me.txtSubject = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'lblEmailField
        '
        Me.lblEmailField.Location = New System.Drawing.Point(12, 55)
        Me.lblEmailField.Size = New System.Drawing.Size(100, 20)
        Me.lblEmailField.Text = "E-mail field:"
        Me.lblEmailField.Name = "lblEmailField"
        '
        'cboEmailField
        '
        Me.cboEmailField.Location = New System.Drawing.Point(116, 52)
        Me.cboEmailField.Size = New System.Drawing.Size(252, 21)
        Me.cboEmailField.Name = "cboEmailField"
        '
        'lblSubject
        '
        Me.lblSubject.Location = New System.Drawing.Point(12, 85)
        Me.lblSubject.Size = New System.Drawing.Size(100, 20)
        Me.lblSubject.Text = "Subject:"
        Me.lblSubject.Name = "lblSubject"
        '
        'txtSubject
        '
        Me.txtSubject.Location = New System.Drawing.Point(116, 82)
        Me.txtSubject.Size = New System.Drawing.Size(252, 20)
        Me.txtSubject.Name = "txtSubject"
        '
        'WordEmailPopup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(380, 190)
        Me.Controls.Add(Me.txtSubject)
        Me.Controls.Add(Me.lblSubject)
        Me.Controls.Add(Me.cboEmailField)
        Me.Controls.Add(Me.lblEmailField)
        Me.Name = "WordEmailPopup"
        Me.Text = "Merge to E-mail"
        Me.Title = "Merge to E-mail"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblEmailField As System.Windows.Forms.Label
    Friend WithEvents cboEmailField As System.Windows.Forms.ComboBox
    Friend WithEvents lblSubject As System.Windows.Forms.Label
    Friend WithEvents txtSubject As System.Windows.Forms.TextBox
End Class
