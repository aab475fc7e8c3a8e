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
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblDisplayText = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lblDisplayText
        '
        Me.lblDisplayText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblDisplayText.Location = New System.Drawing.Point(0, 0)
        Me.lblDisplayText.Name = "lblDisplayText"
        Me.lblDisplayText.Size = New System.Drawing.Size(200, 60)
        Me.lblDisplayText.TabIndex = 0
        Me.lblDisplayText.Text = "Retrieving data, please wait..."
        Me.lblDisplayText.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Updating
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(200, 60)
        Me.Controls.Add(Me.lblDisplayText)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "Updating"
        Me.ShowInTaskbar = False
        Me.Text = "Updating"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblDisplayText As System.Windows.Forms.Label
End Class
