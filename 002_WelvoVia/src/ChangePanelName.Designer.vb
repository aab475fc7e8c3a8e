<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ChangePanelName
    Inherits BaseDialog

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblPanelTitle = New System.Windows.Forms.Label
        Me.txtPanelTitle = New System.Windows.Forms.TextBox
        Me.pnlMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblPanelTitle
        '
        Me.lblPanelTitle.AutoSize = True
        Me.lblPanelTitle.Location = New System.Drawing.Point(12, 16)
        Me.lblPanelTitle.Name = "lblPanelTitle"
        Me.lblPanelTitle.Text = "Panel Title:"
        '
        'txtPanelTitle
        '
        Me.txtPanelTitle.Location = New System.Drawing.Point(88, 13)
        Me.txtPanelTitle.Name = "txtPanelTitle"
        Me.txtPanelTitle.Size = New System.Drawing.Size(300, 20)
        Me.txtPanelTitle.TabIndex = 0
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.lblPanelTitle)
        Me.pnlMain.Controls.Add(Me.txtPanelTitle)
        '
        'ChangePanelName
        '
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(586, 140)
        Me.Name = "ChangePanelName"
        Me.Text = "Change Panel Name"
        Me.Title = "Panel Name"
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblPanelTitle As System.Windows.Forms.Label
    Friend WithEvents txtPanelTitle As System.Windows.Forms.TextBox
End Class
