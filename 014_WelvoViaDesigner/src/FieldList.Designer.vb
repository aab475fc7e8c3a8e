<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FieldList
    Inherits System.Windows.Forms.Form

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
        Me.lstFields = New System.Windows.Forms.ListBox
        Me.SuspendLayout()
        '
        'lstFields
        '
        Me.lstFields.Location = New System.Drawing.Point(0, 0)
        Me.lstFields.Size = New System.Drawing.Size(240, 320)
        Me.lstFields.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstFields.Name = "lstFields"
        '
        'FieldList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.Controls.Add(Me.lstFields)
        Me.Name = "FieldList"
        Me.Text = "Fields"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstFields As System.Windows.Forms.ListBox
End Class
