<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GraphHelp
    Inherits BaseDialog

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtHelp = New System.Windows.Forms.TextBox
        Me.pnlMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtHelp
        '
        Me.txtHelp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtHelp.Multiline = True
        Me.txtHelp.Name = "txtHelp"
        Me.txtHelp.ReadOnly = True
        Me.txtHelp.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtHelp.Text = "Graph type: bars, pies, donuts, funnels or lines." & vbCrLf & vbCrLf & _
            "Category: one bar or slice for each value of this field." & vbCrLf & vbCrLf & _
            "Group: optional; one group of bars, or one pie, for each value of this field. A date field gives one group per month." & vbCrLf & vbCrLf & _
            "Value: Count counts the records; Sum and Average total the chosen field." & vbCrLf & vbCrLf & _
            "Target: draws a line at the value you enter." & vbCrLf & vbCrLf & _
            "Click a bar or slice to list the records behind it."
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.txtHelp)
        '
        'GraphHelp
        '
        Me.AcceptButton = Me.btnOK
        Me.btnCancel.Visible = False
        Me.Name = "GraphHelp"
        Me.Text = "Graph Help"
        Me.Title = "Graph Help"
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtHelp As System.Windows.Forms.TextBox
End Class
