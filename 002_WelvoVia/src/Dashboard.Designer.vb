<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Dashboard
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.tlbMain = New System.Windows.Forms.ToolStrip
        Me.btnNew = New System.Windows.Forms.ToolStripButton
        Me.btnOpen = New System.Windows.Forms.ToolStripButton
        Me.btnSave = New System.Windows.Forms.ToolStripButton
        Me.btnRefresh = New System.Windows.Forms.ToolStripButton
        Me.btnPrint = New System.Windows.Forms.ToolStripButton
        Me.btnPreferences = New System.Windows.Forms.ToolStripButton
        Me.btnColors = New System.Windows.Forms.ToolStripButton
        Me.btnHelp = New System.Windows.Forms.ToolStripButton
        Me.btnAbout = New System.Windows.Forms.ToolStripButton
        Me.stsMain = New System.Windows.Forms.StatusStrip
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel
        Me.grdDashboard = New WelvoVia.DashboardGrid
        Me.tmrRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.tlbMain.SuspendLayout()
        Me.stsMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'tlbMain
        '
        Me.tlbMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnNew, Me.btnOpen, Me.btnSave, Me.btnRefresh, Me.btnPrint, Me.btnPreferences, Me.btnColors, Me.btnHelp, Me.btnAbout})
        Me.tlbMain.Name = "tlbMain"
        '
        'btnNew
        '
        Me.btnNew.Image = My.Resources.tlbrNew
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Text = "New"
        Me.btnNew.ToolTipText = "New Dashboard"
        '
        'btnOpen
        '
        Me.btnOpen.Image = My.Resources.tlbrLoad
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Text = "Open"
        Me.btnOpen.ToolTipText = "Open a saved dashboard"
        '
        'btnSave
        '
        Me.btnSave.Image = My.Resources.tlbrSave
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Text = "Save"
        Me.btnSave.ToolTipText = "Save this dashboard"
        '
        'btnRefresh
        '
        Me.btnRefresh.Image = My.Resources.tlbrRefresh
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Text = "Refresh"
        Me.btnRefresh.ToolTipText = "Refresh all panels"
        '
        'btnPrint
        '
        Me.btnPrint.Image = My.Resources.tlbrPrint
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Text = "Print"
        Me.btnPrint.ToolTipText = "Print, PDF or Excel"
        '
        'btnPreferences
        '
        Me.btnPreferences.Image = My.Resources.tlbrSettings
        Me.btnPreferences.Name = "btnPreferences"
        Me.btnPreferences.Text = "Preferences"
        '
        'btnColors
        '
        Me.btnColors.Image = My.Resources.SelectColorIcon
        Me.btnColors.Name = "btnColors"
        Me.btnColors.Text = "Colors"
        Me.btnColors.ToolTipText = "Dashboard colors"
        '
        'btnHelp
        '
        Me.btnHelp.Image = My.Resources.tlbrHelp
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Text = "Help"
        Me.btnHelp.ToolTipText = "Getting started"
        '
        'btnAbout
        '
        Me.btnAbout.Image = My.Resources.tlbrAbout
        Me.btnAbout.Name = "btnAbout"
        Me.btnAbout.Text = "About"
        '
        'stsMain
        '
        Me.stsMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus})
        Me.stsMain.Name = "stsMain"
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Spring = True
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'grdDashboard
        '
        Me.grdDashboard.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdDashboard.Name = "grdDashboard"
        '
        'Dashboard
        '
        Me.Controls.Add(Me.grdDashboard)
        Me.Controls.Add(Me.stsMain)
        Me.Controls.Add(Me.tlbMain)
        Me.Name = "Dashboard"
        Me.Size = New System.Drawing.Size(640, 425)
        Me.tlbMain.ResumeLayout(False)
        Me.tlbMain.PerformLayout()
        Me.stsMain.ResumeLayout(False)
        Me.stsMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tlbMain As System.Windows.Forms.ToolStrip
    Friend WithEvents btnNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnOpen As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnRefresh As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnPrint As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnPreferences As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnColors As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnHelp As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnAbout As System.Windows.Forms.ToolStripButton
    Friend WithEvents stsMain As System.Windows.Forms.StatusStrip
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents grdDashboard As WelvoVia.DashboardGrid
    Friend WithEvents tmrRefresh As System.Windows.Forms.Timer
End Class
