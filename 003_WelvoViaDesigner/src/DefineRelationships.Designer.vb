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
        Me.SuspendLayout()
        '
        'lstRelationships
        '
        Me.lstRelationships.Location = New System.Drawing.Point(12, 52)
        Me.lstRelationships.Size = New System.Drawing.Size(396, 190)
        Me.lstRelationships.Name = "lstRelationships"
        '
        'DefineRelationships
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(420, 300)
        Me.Controls.Add(Me.lstRelationships)
        Me.Name = "DefineRelationships"
        Me.Text = "Define Relationships"
        Me.Title = "Define Relationships"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstRelationships As System.Windows.Forms.ListBox
End Class
