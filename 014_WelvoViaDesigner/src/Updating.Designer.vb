<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Updating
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
        Me.lblDisplayText = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblDisplayText
        '
        Me.lblDisplayText.Location = New System.Drawing.Point(12, 20)
        Me.lblDisplayText.Size = New System.Drawing.Size(276, 20)
        Me.lblDisplayText.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblDisplayText.Name = "lblDisplayText"
        '
        'Updating
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(300, 60)
        Me.Controls.Add(Me.lblDisplayText)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Name = "Updating"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblDisplayText As System.Windows.Forms.Label
End Class
