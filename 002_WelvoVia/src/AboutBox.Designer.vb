<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AboutBox
    Inherits BaseDialog

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblAbout = New System.Windows.Forms.Label
        Me.pnlMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblAbout
        '
        Me.lblAbout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblAbout.Name = "lblAbout"
        Me.lblAbout.Padding = New System.Windows.Forms.Padding(12)
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.lblAbout)
        '
        'AboutBox
        '
        Me.AcceptButton = Me.btnOK
        Me.btnCancel.Visible = False
        Me.ClientSize = New System.Drawing.Size(586, 220)
        Me.Name = "AboutBox"
        Me.Text = "About"
        Me.Title = "About"
        Me.pnlMain.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblAbout As System.Windows.Forms.Label
End Class
