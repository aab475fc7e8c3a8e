<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ContactDetailsPropertiesControl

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
    Me.lstLayouts = New System.Windows.Forms.ListBox()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.SuspendLayout()
    '
    'lstLayouts
    '
    Me.lstLayouts.FormattingEnabled = True
    Me.lstLayouts.Location = New System.Drawing.Point(166, 72)
    Me.lstLayouts.Name = "lstLayouts"
    Me.lstLayouts.Size = New System.Drawing.Size(187, 225)
    Me.lstLayouts.TabIndex = 3
    '
    'Label1
    '
    Me.Label1.AutoSize = True
    Me.Label1.Location = New System.Drawing.Point(166, 56)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(187, 13)
    Me.Label1.TabIndex = 2
    Me.Label1.Text = "Which Layout do you want to display?"
    '
    'ContactDetailsPropertiesControl
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.Controls.Add(Me.lstLayouts)
    Me.Controls.Add(Me.Label1)
    Me.Name = "ContactDetailsPropertiesControl"
    Me.Size = New System.Drawing.Size(518, 353)
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents lstLayouts As System.Windows.Forms.ListBox
  Friend WithEvents Label1 As System.Windows.Forms.Label

End Class
