<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TaldaTroLiteFeatureNotAvailable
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
        Me.lblInfo = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblInfo
        '
        Me.lblInfo.Location = New System.Drawing.Point(12, 52)
        Me.lblInfo.Size = New System.Drawing.Size(356, 50)
        Me.lblInfo.Text = "This feature is not available in the edition of WelvoVia Designer that is activated."
        Me.lblInfo.Name = "lblInfo"
        '
        'TaldaTroLiteFeatureNotAvailable
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(380, 160)
        Me.Controls.Add(Me.lblInfo)
        Me.ShowCancelButton = False
        Me.Name = "TaldaTroLiteFeatureNotAvailable"
        Me.Text = "Feature not available"
        Me.Title = "Feature not available"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblInfo As System.Windows.Forms.Label
End Class
