<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AboutBox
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
        Me.lnkErasePersonalSettings = New System.Windows.Forms.LinkLabel
        Me.SuspendLayout()
        '
        'lblInfo
        '
        Me.lblInfo.Location = New System.Drawing.Point(12, 52)
        Me.lblInfo.Size = New System.Drawing.Size(396, 90)
        Me.lblInfo.Name = "lblInfo"
        '
        'lnkErasePersonalSettings
        '
        Me.lnkErasePersonalSettings.Location = New System.Drawing.Point(12, 146)
        Me.lnkErasePersonalSettings.Size = New System.Drawing.Size(200, 20)
        Me.lnkErasePersonalSettings.Text = "Erase Personal Settings"
        Me.lnkErasePersonalSettings.Name = "lnkErasePersonalSettings"
        '
        'AboutBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(420, 210)
        Me.Controls.Add(Me.lnkErasePersonalSettings)
        Me.Controls.Add(Me.lblInfo)
        Me.ShowCancelButton = False
        Me.Name = "AboutBox"
        Me.Text = "About"
        Me.Title = "About"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents lnkErasePersonalSettings As System.Windows.Forms.LinkLabel
End Class
