<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GettingStartedWizard
    Inherits BaseDialog

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblSteps = New System.Windows.Forms.Label
        Me.chkShowAgain = New System.Windows.Forms.CheckBox
        Me.pnlMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblSteps
        '
        Me.lblSteps.Location = New System.Drawing.Point(12, 12)
        Me.lblSteps.Name = "lblSteps"
        Me.lblSteps.Size = New System.Drawing.Size(560, 90)
        Me.lblSteps.Text = "1. Click the plus sign at the bottom of the dashboard to add a row of panels." & vbCrLf & _
            "2. In the Panel Wizard, choose the ACT! data to show and set its filters." & vbCrLf & _
            "3. Choose how to show it: a list, a graph or a table of key figures." & vbCrLf & _
            "4. Save the dashboard; it opens again the next time."
        '
        'chkShowAgain
        '
        Me.chkShowAgain.AutoSize = True
        Me.chkShowAgain.Location = New System.Drawing.Point(12, 108)
        Me.chkShowAgain.Name = "chkShowAgain"
        Me.chkShowAgain.TabIndex = 0
        Me.chkShowAgain.Text = "Show this the next time the dashboard starts"
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.lblSteps)
        Me.pnlMain.Controls.Add(Me.chkShowAgain)
        '
        'GettingStartedWizard
        '
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(586, 240)
        Me.Name = "GettingStartedWizard"
        Me.Text = "Getting Started"
        Me.Title = "Getting Started"
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblSteps As System.Windows.Forms.Label
    Friend WithEvents chkShowAgain As System.Windows.Forms.CheckBox
End Class
