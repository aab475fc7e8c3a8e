Imports Infragistics.Win.UltraWinGrid

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Home
    Inherits WelvoVia.Designer.BaseEntityManagerPanel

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
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraExplorerBarGroup1 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraExplorerBarGroup2 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraExplorerBarGroup3 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraExplorerBarGroup4 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.UltraExplorerBarContainerControl2 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
        Me.lnkHelpFile = New System.Windows.Forms.LinkLabel
        Me.Label1 = New System.Windows.Forms.Label
        Me.UltraExplorerBarContainerControl3 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
        Me.lnkGettingStarted = New System.Windows.Forms.LinkLabel
        Me.lnkExportSchema = New System.Windows.Forms.LinkLabel
        Me.Label2 = New System.Windows.Forms.Label
        Me.UltraExplorerBarContainerControl4 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
        Me.lnkGoToTables = New System.Windows.Forms.LinkLabel
        Me.Label5 = New System.Windows.Forms.Label
        Me.UltraExplorerBarContainerControl1 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
        Me.Label3 = New System.Windows.Forms.Label
        Me.lnkSaveDefaultPersonalSettings = New System.Windows.Forms.LinkLabel
        Me.lnkOpenWelcomeScreen = New System.Windows.Forms.LinkLabel
        Me.chkShowWelcomeScreen = New System.Windows.Forms.CheckBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.UltraExplorerBar1 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar
        Me.lblTitle = New System.Windows.Forms.Label
        Me.lblVersion = New System.Windows.Forms.Label
        Me.UltraExplorerBarContainerControl2.SuspendLayout()
        Me.UltraExplorerBarContainerControl3.SuspendLayout()
        Me.UltraExplorerBarContainerControl4.SuspendLayout()
        Me.UltraExplorerBarContainerControl1.SuspendLayout()
        CType(Me.UltraExplorerBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraExplorerBar1.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraExplorerBarContainerControl2
        '
        Me.UltraExplorerBarContainerControl2.AutoSize = True
        Me.UltraExplorerBarContainerControl2.Controls.Add(Me.lnkHelpFile)
        Me.UltraExplorerBarContainerControl2.Controls.Add(Me.Label1)
        Me.UltraExplorerBarContainerControl2.Location = New System.Drawing.Point(28, 47)
        Me.UltraExplorerBarContainerControl2.Name = "UltraExplorerBarContainerControl2"
        Me.UltraExplorerBarContainerControl2.Size = New System.Drawing.Size(599, 30)
        Me.UltraExplorerBarContainerControl2.TabIndex = 1
        '
        'lnkHelpFile
        '
        Me.lnkHelpFile.AutoSize = True
        Me.lnkHelpFile.Dock = System.Windows.Forms.DockStyle.Top
        Me.lnkHelpFile.Location = New System.Drawing.Point(0, 17)
        Me.lnkHelpFile.Name = "lnkHelpFile"
        Me.lnkHelpFile.Size = New System.Drawing.Size(77, 13)
        Me.lnkHelpFile.TabIndex = 1
        Me.lnkHelpFile.TabStop = True
        Me.lnkHelpFile.Text = "Open Help File"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Padding = New System.Windows.Forms.Padding(0, 0, 0, 4)
        Me.Label1.Size = New System.Drawing.Size(475, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Before doing anything else, read the included help file to better familiarize you" & _
            "rself with this software."
        '
        'UltraExplorerBarContainerControl3
        '
        Me.UltraExplorerBarContainerControl3.AutoSize = True
        Me.UltraExplorerBarContainerControl3.Controls.Add(Me.lnkExportSchema)
        Me.UltraExplorerBarContainerControl3.Controls.Add(Me.lnkGettingStarted)
        Me.UltraExplorerBarContainerControl3.Controls.Add(Me.Label2)
        Me.UltraExplorerBarContainerControl3.Location = New System.Drawing.Point(28, 134)
        Me.UltraExplorerBarContainerControl3.Name = "UltraExplorerBarContainerControl3"
        Me.UltraExplorerBarContainerControl3.Size = New System.Drawing.Size(599, 30)
        Me.UltraExplorerBarContainerControl3.TabIndex = 2
        '
        'lnkGettingStarted
        '
        Me.lnkGettingStarted.AutoSize = True
        Me.lnkGettingStarted.Dock = System.Windows.Forms.DockStyle.Top
        Me.lnkGettingStarted.Location = New System.Drawing.Point(0, 17)
        Me.lnkGettingStarted.Name = "lnkGettingStarted"
        Me.lnkGettingStarted.Size = New System.Drawing.Size(138, 13)
        Me.lnkGettingStarted.TabIndex = 1
        Me.lnkGettingStarted.TabStop = True
        Me.lnkGettingStarted.Text = "Apply a Database Template"
        '
        'lnkExportSchema
        '
        Me.lnkExportSchema.AutoSize = True
        Me.lnkExportSchema.Dock = System.Windows.Forms.DockStyle.Top
        Me.lnkExportSchema.Name = "lnkExportSchema"
        Me.lnkExportSchema.TabStop = True
        Me.lnkExportSchema.Text = "Export Schema"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Padding = New System.Windows.Forms.Padding(0, 0, 0, 4)
        Me.Label2.Size = New System.Drawing.Size(523, 17)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "The Database Template Wizard will assist you by using pre-made templates to creat" & _
            "e tables and fields for you."
        '
        'UltraExplorerBarContainerControl4
        '
        Me.UltraExplorerBarContainerControl4.AutoSize = True
        Me.UltraExplorerBarContainerControl4.Controls.Add(Me.lnkGoToTables)
        Me.UltraExplorerBarContainerControl4.Controls.Add(Me.Label5)
        Me.UltraExplorerBarContainerControl4.Location = New System.Drawing.Point(28, 221)
        Me.UltraExplorerBarContainerControl4.Name = "UltraExplorerBarContainerControl4"
        Me.UltraExplorerBarContainerControl4.Size = New System.Drawing.Size(599, 30)
        Me.UltraExplorerBarContainerControl4.TabIndex = 4
        '
        'lnkGoToTables
        '
        Me.lnkGoToTables.AutoSize = True
        Me.lnkGoToTables.Dock = System.Windows.Forms.DockStyle.Top
        Me.lnkGoToTables.Location = New System.Drawing.Point(0, 17)
        Me.lnkGoToTables.Name = "lnkGoToTables"
        Me.lnkGoToTables.Size = New System.Drawing.Size(68, 13)
        Me.lnkGoToTables.TabIndex = 1
        Me.lnkGoToTables.TabStop = True
        Me.lnkGoToTables.Text = "Go to Tables"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label5.Location = New System.Drawing.Point(0, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Padding = New System.Windows.Forms.Padding(0, 0, 0, 4)
        Me.Label5.Size = New System.Drawing.Size(592, 17)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Click the link below to start working with tables.  This is also where you would " & _
            "Import/Export your WelvoVia Designer Schema."
        '
        'UltraExplorerBarContainerControl1
        '
        Me.UltraExplorerBarContainerControl1.AutoSize = True
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.Label3)
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.lnkSaveDefaultPersonalSettings)
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.lnkOpenWelcomeScreen)
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.chkShowWelcomeScreen)
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.Label4)
        Me.UltraExplorerBarContainerControl1.Location = New System.Drawing.Point(28, 308)
        Me.UltraExplorerBarContainerControl1.Name = "UltraExplorerBarContainerControl1"
        Me.UltraExplorerBarContainerControl1.Size = New System.Drawing.Size(599, 113)
        Me.UltraExplorerBarContainerControl1.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(20, 61)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(174, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Set Default Personal Settings"
        '
        'lnkSaveDefaultPersonalSettings
        '
        Me.lnkSaveDefaultPersonalSettings.AutoSize = True
        Me.lnkSaveDefaultPersonalSettings.Location = New System.Drawing.Point(203, 91)
        Me.lnkSaveDefaultPersonalSettings.Name = "lnkSaveDefaultPersonalSettings"
        Me.lnkSaveDefaultPersonalSettings.Size = New System.Drawing.Size(205, 13)
        Me.lnkSaveDefaultPersonalSettings.TabIndex = 3
        Me.lnkSaveDefaultPersonalSettings.TabStop = True
        Me.lnkSaveDefaultPersonalSettings.Text = "Save Current Personal Settings as Default"
        '
        'lnkOpenWelcomeScreen
        '
        Me.lnkOpenWelcomeScreen.AutoSize = True
        Me.lnkOpenWelcomeScreen.Location = New System.Drawing.Point(20, 24)
        Me.lnkOpenWelcomeScreen.Name = "lnkOpenWelcomeScreen"
        Me.lnkOpenWelcomeScreen.Size = New System.Drawing.Size(118, 13)
        Me.lnkOpenWelcomeScreen.TabIndex = 2
        Me.lnkOpenWelcomeScreen.TabStop = True
        Me.lnkOpenWelcomeScreen.Text = "Open Welcome Screen"
        '
        'chkShowWelcomeScreen
        '
        Me.chkShowWelcomeScreen.AutoSize = True
        Me.chkShowWelcomeScreen.Location = New System.Drawing.Point(4, 4)
        Me.chkShowWelcomeScreen.Name = "chkShowWelcomeScreen"
        Me.chkShowWelcomeScreen.Size = New System.Drawing.Size(223, 17)
        Me.chkShowWelcomeScreen.TabIndex = 0
        Me.chkShowWelcomeScreen.Text = "Show Welcome screen when ACT! starts."
        Me.chkShowWelcomeScreen.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(20, 77)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(465, 32)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Use this option to save your current personal settings (including column order and" & _
            " column widths) as the default for all users."
        '
        'UltraExplorerBar1
        '
        Appearance1.BackColor = System.Drawing.Color.White
        Appearance1.BackColor2 = System.Drawing.Color.White
        Me.UltraExplorerBar1.Appearance = Appearance1
        Me.UltraExplorerBar1.Controls.Add(Me.UltraExplorerBarContainerControl2)
        Me.UltraExplorerBar1.Controls.Add(Me.UltraExplorerBarContainerControl3)
        Me.UltraExplorerBar1.Controls.Add(Me.UltraExplorerBarContainerControl1)
        Me.UltraExplorerBar1.Controls.Add(Me.UltraExplorerBarContainerControl4)
        Me.UltraExplorerBar1.Dock = System.Windows.Forms.DockStyle.Fill
        UltraExplorerBarGroup1.Container = Me.UltraExplorerBarContainerControl2
        Appearance5.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer))
        UltraExplorerBarGroup1.Settings.AppearancesSmall.ActiveAppearance = Appearance5
        Appearance8.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer))
        UltraExplorerBarGroup1.Settings.AppearancesSmall.Appearance = Appearance8
        Appearance9.BackColor = System.Drawing.Color.Gainsboro
        Appearance9.BackColor2 = System.Drawing.Color.LightGray
        Appearance9.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        UltraExplorerBarGroup1.Settings.AppearancesSmall.HeaderAppearance = Appearance9
        UltraExplorerBarGroup1.Settings.ContainerHeight = 30
        UltraExplorerBarGroup1.Text = "Manual"
        UltraExplorerBarGroup2.Container = Me.UltraExplorerBarContainerControl3
        Appearance6.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer))
        UltraExplorerBarGroup2.Settings.AppearancesSmall.ActiveAppearance = Appearance6
        Appearance7.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer))
        UltraExplorerBarGroup2.Settings.AppearancesSmall.Appearance = Appearance7
        Appearance10.BackColor = System.Drawing.Color.Gainsboro
        Appearance10.BackColor2 = System.Drawing.Color.LightGray
        Appearance10.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        UltraExplorerBarGroup2.Settings.AppearancesSmall.HeaderAppearance = Appearance10
        UltraExplorerBarGroup2.Settings.ContainerHeight = 30
        UltraExplorerBarGroup2.Text = "Apply Database Template"
        UltraExplorerBarGroup3.Container = Me.UltraExplorerBarContainerControl4
        Appearance2.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer))
        UltraExplorerBarGroup3.Settings.AppearancesSmall.ActiveAppearance = Appearance2
        Appearance3.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer))
        UltraExplorerBarGroup3.Settings.AppearancesSmall.Appearance = Appearance3
        Appearance4.BackColor = System.Drawing.Color.Gainsboro
        Appearance4.BackColor2 = System.Drawing.Color.LightGray
        Appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        UltraExplorerBarGroup3.Settings.AppearancesSmall.HeaderAppearance = Appearance4
        UltraExplorerBarGroup3.Settings.ContainerHeight = 30
        UltraExplorerBarGroup3.Text = "Design Tables"
        UltraExplorerBarGroup4.Container = Me.UltraExplorerBarContainerControl1
        Appearance11.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer))
        UltraExplorerBarGroup4.Settings.AppearancesSmall.ActiveAppearance = Appearance11
        Appearance12.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer))
        UltraExplorerBarGroup4.Settings.AppearancesSmall.Appearance = Appearance12
        Appearance13.BackColor = System.Drawing.Color.Gainsboro
        Appearance13.BackColor2 = System.Drawing.Color.LightGray
        Appearance13.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        UltraExplorerBarGroup4.Settings.AppearancesSmall.HeaderAppearance = Appearance13
        UltraExplorerBarGroup4.Settings.ContainerHeight = 113
        UltraExplorerBarGroup4.Text = "Options"
        Me.UltraExplorerBar1.Groups.AddRange(New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup() {UltraExplorerBarGroup1, UltraExplorerBarGroup2, UltraExplorerBarGroup3, UltraExplorerBarGroup4})
        Me.UltraExplorerBar1.GroupSettings.Style = Infragistics.Win.UltraWinExplorerBar.GroupStyle.Office2007
        Me.UltraExplorerBar1.Location = New System.Drawing.Point(0, 51)
        Me.UltraExplorerBar1.Name = "UltraExplorerBar1"
        Me.UltraExplorerBar1.Size = New System.Drawing.Size(648, 515)
        Me.UltraExplorerBar1.TabIndex = 0
        Me.UltraExplorerBar1.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'lblTitle
        '
        Me.lblTitle.BackColor = System.Drawing.Color.White
        Me.lblTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.Location = New System.Drawing.Point(0, 0)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(648, 29)
        Me.lblTitle.TabIndex = 1
        Me.lblTitle.Text = "WelvoVia Designer"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblVersion
        '
        Me.lblVersion.BackColor = System.Drawing.Color.White
        Me.lblVersion.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVersion.Location = New System.Drawing.Point(0, 29)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(648, 22)
        Me.lblVersion.TabIndex = 2
        Me.lblVersion.Text = "v.0"
        Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Home
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.Controls.Add(Me.UltraExplorerBar1)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.lblTitle)
        Me.Name = "Home"
        Me.Size = New System.Drawing.Size(648, 566)
        Me.UltraExplorerBarContainerControl2.ResumeLayout(False)
        Me.UltraExplorerBarContainerControl2.PerformLayout()
        Me.UltraExplorerBarContainerControl3.ResumeLayout(False)
        Me.UltraExplorerBarContainerControl3.PerformLayout()
        Me.UltraExplorerBarContainerControl4.ResumeLayout(False)
        Me.UltraExplorerBarContainerControl4.PerformLayout()
        Me.UltraExplorerBarContainerControl1.ResumeLayout(False)
        Me.UltraExplorerBarContainerControl1.PerformLayout()
        CType(Me.UltraExplorerBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraExplorerBar1.ResumeLayout(False)
        Me.UltraExplorerBar1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents UltraExplorerBar1 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar
    Friend WithEvents lnkHelpFile As System.Windows.Forms.LinkLabel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents UltraExplorerBarContainerControl2 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents UltraExplorerBarContainerControl3 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents lnkGettingStarted As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkExportSchema As System.Windows.Forms.LinkLabel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents UltraExplorerBarContainerControl1 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents UltraExplorerBarContainerControl4 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents lnkGoToTables As System.Windows.Forms.LinkLabel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents chkShowWelcomeScreen As System.Windows.Forms.CheckBox
    Friend WithEvents lnkOpenWelcomeScreen As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkSaveDefaultPersonalSettings As System.Windows.Forms.LinkLabel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label

End Class
