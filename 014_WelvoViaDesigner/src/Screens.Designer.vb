<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Screens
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
        Me.lstScreens = New System.Windows.Forms.ListBox
        Me.pnlLinks = New System.Windows.Forms.FlowLayoutPanel
        Me.lnkDefineScreens = New System.Windows.Forms.LinkLabel
        Me.SuspendLayout()
        '
        'lstScreens
        '
        Me.lstScreens.Location = New System.Drawing.Point(0, 0)
        Me.lstScreens.Size = New System.Drawing.Size(400, 300)
        Me.lstScreens.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstScreens.Name = "lstScreens"
        '
        'pnlLinks
        '
        Me.pnlLinks.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlLinks.Size = New System.Drawing.Size(400, 24)
        Me.pnlLinks.Name = "pnlLinks"
        Me.pnlLinks.Controls.Add(Me.lnkDefineScreens)
        '
        'lnkDefineScreens
        '
        Me.lnkDefineScreens.AutoSize = True
        Me.lnkDefineScreens.Text = "Design Screens"
        Me.lnkDefineScreens.Name = "lnkDefineScreens"
        '
        'Screens
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(400, 300)
        Me.Controls.Add(Me.lstScreens)
        Me.Controls.Add(Me.pnlLinks)
        Me.Name = "Screens"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstScreens As System.Windows.Forms.ListBox
    Friend WithEvents pnlLinks As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents lnkDefineScreens As System.Windows.Forms.LinkLabel
End Class
