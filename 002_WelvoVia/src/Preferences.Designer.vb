<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Preferences
    Inherits BaseDialog

    'Form overrides dispose to clean up the component list.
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.chkShowInSeparateWindow = New System.Windows.Forms.CheckBox
        Me.chkAutoStart = New System.Windows.Forms.CheckBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.optNamedDashboard = New System.Windows.Forms.RadioButton
        Me.optLastOpenedDashboard = New System.Windows.Forms.RadioButton
        Me.txtNamedDashboard = New System.Windows.Forms.TextBox
        Me.btnSelectDash = New System.Windows.Forms.Button
        Me.Label16 = New System.Windows.Forms.Label
        Me.chkDisableRefresh = New System.Windows.Forms.CheckBox
        Me.txtRefreshInterval = New System.Windows.Forms.NumericUpDown
        Me.Label15 = New System.Windows.Forms.Label
        Me.chkGettingStarted = New System.Windows.Forms.CheckBox
        Me.txtDashSavesPath = New System.Windows.Forms.TextBox
        Me.btnBrowseSavedDashLocation = New System.Windows.Forms.Button
        Me.Label10 = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.Panel2.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.txtRefreshInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel2
        '
        Me.Panel2.Location = New System.Drawing.Point(0, 193)
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.GroupBox5)
        Me.pnlMain.Controls.Add(Me.GroupBox4)
        Me.pnlMain.Controls.Add(Me.GroupBox3)
        Me.pnlMain.Controls.Add(Me.GroupBox2)
        Me.pnlMain.Size = New System.Drawing.Size(586, 137)
        '
        'chkShowInSeparateWindow
        '
        Me.chkShowInSeparateWindow.AutoSize = True
        Me.chkShowInSeparateWindow.Location = New System.Drawing.Point(13, 73)
        Me.chkShowInSeparateWindow.Name = "chkShowInSeparateWindow"
        Me.chkShowInSeparateWindow.Size = New System.Drawing.Size(211, 17)
        Me.chkShowInSeparateWindow.TabIndex = 44
        Me.chkShowInSeparateWindow.Text = "Show Dashboard in a separate window"
        Me.chkShowInSeparateWindow.UseVisualStyleBackColor = True
        Me.chkShowInSeparateWindow.Visible = False
        '
        'chkAutoStart
        '
        Me.chkAutoStart.AutoSize = True
        Me.chkAutoStart.Location = New System.Drawing.Point(13, 48)
        Me.chkAutoStart.Name = "chkAutoStart"
        Me.chkAutoStart.Size = New System.Drawing.Size(191, 17)
        Me.chkAutoStart.TabIndex = 43
        Me.chkAutoStart.Text = "Load Dashboard when ACT! Starts"
        Me.chkAutoStart.UseVisualStyleBackColor = True
        Me.chkAutoStart.Visible = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.optNamedDashboard)
        Me.GroupBox2.Controls.Add(Me.optLastOpenedDashboard)
        Me.GroupBox2.Controls.Add(Me.txtNamedDashboard)
        Me.GroupBox2.Controls.Add(Me.btnSelectDash)
        Me.GroupBox2.Location = New System.Drawing.Point(313, 10)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(248, 96)
        Me.GroupBox2.TabIndex = 42
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Startup Dashboard"
        '
        'optNamedDashboard
        '
        Me.optNamedDashboard.Location = New System.Drawing.Point(8, 40)
        Me.optNamedDashboard.Name = "optNamedDashboard"
        Me.optNamedDashboard.Size = New System.Drawing.Size(120, 24)
        Me.optNamedDashboard.TabIndex = 2
        Me.optNamedDashboard.Text = "Named Dashboard"
        '
        'optLastOpenedDashboard
        '
        Me.optLastOpenedDashboard.Location = New System.Drawing.Point(8, 16)
        Me.optLastOpenedDashboard.Name = "optLastOpenedDashboard"
        Me.optLastOpenedDashboard.Size = New System.Drawing.Size(152, 24)
        Me.optLastOpenedDashboard.TabIndex = 1
        Me.optLastOpenedDashboard.Text = "Last Opened Dashboard"
        '
        'txtNamedDashboard
        '
        Me.txtNamedDashboard.Location = New System.Drawing.Point(24, 64)
        Me.txtNamedDashboard.Name = "txtNamedDashboard"
        Me.txtNamedDashboard.Size = New System.Drawing.Size(184, 20)
        Me.txtNamedDashboard.TabIndex = 0
        '
        'btnSelectDash
        '
        Me.btnSelectDash.Location = New System.Drawing.Point(216, 64)
        Me.btnSelectDash.Name = "btnSelectDash"
        Me.btnSelectDash.Size = New System.Drawing.Size(24, 23)
        Me.btnSelectDash.TabIndex = 32
        Me.btnSelectDash.Text = "..."
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(13, 65)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(224, 32)
        Me.Label16.TabIndex = 41
        Me.Label16.Text = "Note: Changing this value will not take effect until you restart ACT!"
        '
        'chkDisableRefresh
        '
        Me.chkDisableRefresh.Location = New System.Drawing.Point(69, 33)
        Me.chkDisableRefresh.Name = "chkDisableRefresh"
        Me.chkDisableRefresh.Size = New System.Drawing.Size(160, 24)
        Me.chkDisableRefresh.TabIndex = 40
        Me.chkDisableRefresh.Text = "Disable Automatic Refresh"
        '
        'txtRefreshInterval
        '
        Me.txtRefreshInterval.Increment = New Decimal(New Integer() {15, 0, 0, 0})
        Me.txtRefreshInterval.Location = New System.Drawing.Point(13, 33)
        Me.txtRefreshInterval.Maximum = New Decimal(New Integer() {480, 0, 0, 0})
        Me.txtRefreshInterval.Name = "txtRefreshInterval"
        Me.txtRefreshInterval.Size = New System.Drawing.Size(48, 20)
        Me.txtRefreshInterval.TabIndex = 39
        Me.txtRefreshInterval.Value = New Decimal(New Integer() {45, 0, 0, 0})
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(13, 17)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(192, 23)
        Me.Label15.TabIndex = 38
        Me.Label15.Text = "Automatic Refresh Interval (Minutes)"
        '
        'chkGettingStarted
        '
        Me.chkGettingStarted.Location = New System.Drawing.Point(13, 18)
        Me.chkGettingStarted.Name = "chkGettingStarted"
        Me.chkGettingStarted.Size = New System.Drawing.Size(224, 24)
        Me.chkGettingStarted.TabIndex = 37
        Me.chkGettingStarted.Text = "Show Getting Started Wizard"
        '
        'txtDashSavesPath
        '
        Me.txtDashSavesPath.Location = New System.Drawing.Point(16, 37)
        Me.txtDashSavesPath.Name = "txtDashSavesPath"
        Me.txtDashSavesPath.Size = New System.Drawing.Size(192, 20)
        Me.txtDashSavesPath.TabIndex = 34
        '
        'btnBrowseSavedDashLocation
        '
        Me.btnBrowseSavedDashLocation.Location = New System.Drawing.Point(216, 37)
        Me.btnBrowseSavedDashLocation.Name = "btnBrowseSavedDashLocation"
        Me.btnBrowseSavedDashLocation.Size = New System.Drawing.Size(24, 23)
        Me.btnBrowseSavedDashLocation.TabIndex = 35
        Me.btnBrowseSavedDashLocation.Text = "..."
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(16, 21)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(192, 23)
        Me.Label10.TabIndex = 36
        Me.Label10.Text = "Default Saved Dashboards Location"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txtDashSavesPath)
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Controls.Add(Me.btnBrowseSavedDashLocation)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 60)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(248, 66)
        Me.GroupBox3.TabIndex = 45
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Saved File Location"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label16)
        Me.GroupBox4.Controls.Add(Me.txtRefreshInterval)
        Me.GroupBox4.Controls.Add(Me.chkDisableRefresh)
        Me.GroupBox4.Controls.Add(Me.Label15)
        Me.GroupBox4.Location = New System.Drawing.Point(313, 112)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(258, 101)
        Me.GroupBox4.TabIndex = 46
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Automatic Refresh"
        Me.GroupBox4.Visible = False
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.chkShowInSeparateWindow)
        Me.GroupBox5.Controls.Add(Me.chkGettingStarted)
        Me.GroupBox5.Controls.Add(Me.chkAutoStart)
        Me.GroupBox5.Location = New System.Drawing.Point(12, 6)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(248, 44)
        Me.GroupBox5.TabIndex = 47
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "General"
        '
        'Preferences
        '
        Me.ClientSize = New System.Drawing.Size(586, 225)
        Me.Name = "Preferences"
        Me.Text = "WelvoVia Dash Preferences"
        Me.Title = "WelvoVia Dash Preferences"
        Me.Panel2.ResumeLayout(False)
        Me.pnlMain.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.txtRefreshInterval, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents chkShowInSeparateWindow As System.Windows.Forms.CheckBox
    Friend WithEvents chkGettingStarted As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutoStart As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtRefreshInterval As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkDisableRefresh As System.Windows.Forms.CheckBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents txtDashSavesPath As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents btnBrowseSavedDashLocation As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents optNamedDashboard As System.Windows.Forms.RadioButton
    Friend WithEvents optLastOpenedDashboard As System.Windows.Forms.RadioButton
    Friend WithEvents txtNamedDashboard As System.Windows.Forms.TextBox
    Friend WithEvents btnSelectDash As System.Windows.Forms.Button
End Class
