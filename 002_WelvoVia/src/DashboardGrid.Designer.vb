<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DashboardGrid
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DashboardGrid))
        Me.pnlBorder = New System.Windows.Forms.Panel
        Me.picAddStrip = New System.Windows.Forms.PictureBox
        Me.pnlStrips = New System.Windows.Forms.Panel
        Me.pnlBorder.SuspendLayout()
        CType(Me.picAddStrip, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlBorder
        '
        Me.pnlBorder.Controls.Add(Me.picAddStrip)
        Me.pnlBorder.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlBorder.Location = New System.Drawing.Point(123, 0)
        Me.pnlBorder.Name = "pnlBorder"
        Me.pnlBorder.Size = New System.Drawing.Size(27, 150)
        Me.pnlBorder.TabIndex = 1
        '
        'picAddStrip
        '
        Me.picAddStrip.BackColor = System.Drawing.Color.Transparent
        Me.picAddStrip.Image = CType(resources.GetObject("picAddStrip.Image"), System.Drawing.Image)
        Me.picAddStrip.Location = New System.Drawing.Point(3, 59)
        Me.picAddStrip.Name = "picAddStrip"
        Me.picAddStrip.Size = New System.Drawing.Size(24, 24)
        Me.picAddStrip.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picAddStrip.TabIndex = 0
        Me.picAddStrip.TabStop = False
        '
        'pnlStrips
        '
        Me.pnlStrips.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStrips.Location = New System.Drawing.Point(0, 0)
        Me.pnlStrips.Name = "pnlStrips"
        Me.pnlStrips.Size = New System.Drawing.Size(123, 150)
        Me.pnlStrips.TabIndex = 2
        '
        'DashboardGrid
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlStrips)
        Me.Controls.Add(Me.pnlBorder)
        Me.Name = "DashboardGrid"
        Me.pnlBorder.ResumeLayout(False)
        CType(Me.picAddStrip, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlBorder As System.Windows.Forms.Panel
    Friend WithEvents picAddStrip As System.Windows.Forms.PictureBox
    Friend WithEvents pnlStrips As System.Windows.Forms.Panel

End Class
