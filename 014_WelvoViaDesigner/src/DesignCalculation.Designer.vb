<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DesignCalculation
    Inherits BaseEntityManagerPanel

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
        Me.lstCalculations = New System.Windows.Forms.ListBox
        Me.SuspendLayout()
        '
        'lstCalculations
        '
        Me.lstCalculations.Location = New System.Drawing.Point(0, 0)
        Me.lstCalculations.Size = New System.Drawing.Size(400, 300)
        Me.lstCalculations.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstCalculations.Name = "lstCalculations"
        '
        'DesignCalculation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(400, 300)
        Me.Controls.Add(Me.lstCalculations)
        Me.Name = "DesignCalculation"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstCalculations As System.Windows.Forms.ListBox
End Class
