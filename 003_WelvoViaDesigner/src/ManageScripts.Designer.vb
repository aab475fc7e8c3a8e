<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ManageScripts
    Inherits BaseEntityManagerPanel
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
        Me.components = New System.ComponentModel.Container
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraGridBand1 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("Script", -1)
        Dim UltraGridColumn1 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Field")
        Dim UltraGridColumn2 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Screen")
        Dim UltraGridColumn3 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Name")
        Dim UltraGridColumn4 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("TemplateVersion")
        Dim UltraGridColumn5 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("TriggerEvent")
        Dim UltraGridColumn6 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("LastEditUser")
        Dim UltraGridColumn7 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("LastEditDate")
        Dim UltraGridColumn8 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Version")
        Dim UltraGridColumn9 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("SourceCode")
        Dim UltraGridColumn10 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsDisabled")
        Dim UltraGridColumn11 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsLocked")
        Dim UltraGridColumn12 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("LockInfo")
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance18 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance20 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance17 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance16 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance24 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance25 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraExplorerBarGroup1 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance23 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraExplorerBarGroup2 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
        Dim Appearance21 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance22 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance19 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.UltraExplorerBarContainerControl1 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
        Me.lnkLockScript = New System.Windows.Forms.LinkLabel
        Me.lnkDeleteScript = New System.Windows.Forms.LinkLabel
        Me.grdScripts = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.ScriptBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.lnkAddGlobalScript = New System.Windows.Forms.LinkLabel
        Me.lnkGlobalScript = New System.Windows.Forms.LinkLabel
        Me.Label1 = New System.Windows.Forms.Label
        Me.UltraExplorerBarContainerControl2 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
        Me.Label2 = New System.Windows.Forms.Label
        Me.UltraExplorerBar1 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar
        Me.UltraExplorerBarContainerControl1.SuspendLayout()
        CType(Me.grdScripts, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ScriptBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraExplorerBarContainerControl2.SuspendLayout()
        CType(Me.UltraExplorerBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraExplorerBar1.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraExplorerBarContainerControl1
        '
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.lnkLockScript)
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.lnkDeleteScript)
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.grdScripts)
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.lnkAddGlobalScript)
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.lnkGlobalScript)
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.Label1)
        Me.UltraExplorerBarContainerControl1.Location = New System.Drawing.Point(28, 49)
        Me.UltraExplorerBarContainerControl1.Name = "UltraExplorerBarContainerControl1"
        Me.UltraExplorerBarContainerControl1.Size = New System.Drawing.Size(625, 254)
        Me.UltraExplorerBarContainerControl1.TabIndex = 0
        '
        'lnkLockScript
        '
        Me.lnkLockScript.AutoSize = True
        Me.lnkLockScript.BackColor = System.Drawing.Color.Transparent
        Me.lnkLockScript.Location = New System.Drawing.Point(205, 234)
        Me.lnkLockScript.Name = "lnkLockScript"
        Me.lnkLockScript.Size = New System.Drawing.Size(94, 13)
        Me.lnkLockScript.TabIndex = 8
        Me.lnkLockScript.TabStop = True
        Me.lnkLockScript.Text = "Lock Global Script"
        '
        'lnkDeleteScript
        '
        Me.lnkDeleteScript.AutoSize = True
        Me.lnkDeleteScript.BackColor = System.Drawing.Color.Transparent
        Me.lnkDeleteScript.Location = New System.Drawing.Point(98, 234)
        Me.lnkDeleteScript.Name = "lnkDeleteScript"
        Me.lnkDeleteScript.Size = New System.Drawing.Size(101, 13)
        Me.lnkDeleteScript.TabIndex = 7
        Me.lnkDeleteScript.TabStop = True
        Me.lnkDeleteScript.Text = "Delete Global Script"
        '
        'grdScripts
        '
        Me.grdScripts.DataSource = Me.ScriptBindingSource
        Appearance1.BackColor = System.Drawing.SystemColors.Window
        Appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.grdScripts.DisplayLayout.Appearance = Appearance1
        UltraGridColumn1.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append
        UltraGridColumn1.Header.VisiblePosition = 0
        UltraGridColumn1.Hidden = True
        UltraGridColumn2.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append
        UltraGridColumn2.Header.VisiblePosition = 1
        UltraGridColumn2.Hidden = True
        UltraGridColumn3.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append
        UltraGridColumn3.Header.VisiblePosition = 2
        UltraGridColumn3.Width = 152
        UltraGridColumn4.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append
        UltraGridColumn4.Header.VisiblePosition = 3
        UltraGridColumn4.Hidden = True
        UltraGridColumn5.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append
        UltraGridColumn5.Header.VisiblePosition = 4
        UltraGridColumn5.Hidden = True
        UltraGridColumn6.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append
        UltraGridColumn6.Header.VisiblePosition = 5
        UltraGridColumn6.Width = 171
        UltraGridColumn7.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append
        UltraGridColumn7.Header.VisiblePosition = 6
        UltraGridColumn7.Hidden = True
        UltraGridColumn8.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append
        UltraGridColumn8.Header.VisiblePosition = 7
        UltraGridColumn8.Hidden = True
        UltraGridColumn9.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append
        UltraGridColumn9.Header.VisiblePosition = 8
        UltraGridColumn9.Hidden = True
        UltraGridColumn10.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append
        UltraGridColumn10.Header.VisiblePosition = 9
        UltraGridColumn11.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append
        UltraGridColumn11.Header.VisiblePosition = 10
        UltraGridColumn12.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append
        UltraGridColumn12.Header.VisiblePosition = 11
        UltraGridColumn12.Hidden = True
        UltraGridBand1.Columns.AddRange(New Object() {UltraGridColumn1, UltraGridColumn2, UltraGridColumn3, UltraGridColumn4, UltraGridColumn5, UltraGridColumn6, UltraGridColumn7, UltraGridColumn8, UltraGridColumn9, UltraGridColumn10, UltraGridColumn11, UltraGridColumn12})
        Me.grdScripts.DisplayLayout.BandsSerializer.Add(UltraGridBand1)
        Me.grdScripts.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.grdScripts.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
        Appearance10.BackColor = System.Drawing.SystemColors.ActiveBorder
        Appearance10.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance10.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance10.BorderColor = System.Drawing.SystemColors.Window
        Me.grdScripts.DisplayLayout.GroupByBox.Appearance = Appearance10
        Appearance3.ForeColor = System.Drawing.SystemColors.GrayText
        Me.grdScripts.DisplayLayout.GroupByBox.BandLabelAppearance = Appearance3
        Me.grdScripts.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Appearance4.BackColor = System.Drawing.SystemColors.ControlLightLight
        Appearance4.BackColor2 = System.Drawing.SystemColors.Control
        Appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance4.ForeColor = System.Drawing.SystemColors.GrayText
        Me.grdScripts.DisplayLayout.GroupByBox.PromptAppearance = Appearance4
        Me.grdScripts.DisplayLayout.MaxColScrollRegions = 1
        Me.grdScripts.DisplayLayout.MaxRowScrollRegions = 1
        Appearance18.BackColor = System.Drawing.SystemColors.Window
        Appearance18.ForeColor = System.Drawing.SystemColors.ControlText
        Me.grdScripts.DisplayLayout.Override.ActiveCellAppearance = Appearance18
        Appearance6.BackColor = System.Drawing.SystemColors.Highlight
        Appearance6.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.grdScripts.DisplayLayout.Override.ActiveRowAppearance = Appearance6
        Me.grdScripts.DisplayLayout.Override.AllowGroupBy = Infragistics.Win.DefaultableBoolean.[False]
        Me.grdScripts.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.grdScripts.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance20.BackColor = System.Drawing.SystemColors.Window
        Me.grdScripts.DisplayLayout.Override.CardAreaAppearance = Appearance20
        Appearance17.BorderColor = System.Drawing.Color.Silver
        Appearance17.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.grdScripts.DisplayLayout.Override.CellAppearance = Appearance17
        Me.grdScripts.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        Me.grdScripts.DisplayLayout.Override.CellPadding = 0
        Appearance13.BackColor = System.Drawing.SystemColors.Control
        Appearance13.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance13.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance13.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance13.BorderColor = System.Drawing.SystemColors.Window
        Me.grdScripts.DisplayLayout.Override.GroupByRowAppearance = Appearance13
        Appearance16.TextHAlignAsString = "Left"
        Me.grdScripts.DisplayLayout.Override.HeaderAppearance = Appearance16
        Me.grdScripts.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti
        Appearance24.BackColor = System.Drawing.SystemColors.Window
        Appearance24.BorderColor = System.Drawing.Color.Silver
        Me.grdScripts.DisplayLayout.Override.RowAppearance = Appearance24
        Appearance25.BackColor = System.Drawing.SystemColors.ControlLight
        Me.grdScripts.DisplayLayout.Override.TemplateAddRowAppearance = Appearance25
        Me.grdScripts.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.grdScripts.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.grdScripts.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.Horizontal
        Me.grdScripts.Location = New System.Drawing.Point(6, 26)
        Me.grdScripts.Name = "grdScripts"
        Me.grdScripts.Size = New System.Drawing.Size(589, 205)
        Me.grdScripts.TabIndex = 6
        Me.grdScripts.Text = "UltraGrid1"
        '
        'ScriptBindingSource
        '
        Me.ScriptBindingSource.DataSource = GetType(WelvoVia.Designer.Scripting.Script)
        '
        'lnkAddGlobalScript
        '
        Me.lnkAddGlobalScript.AutoSize = True
        Me.lnkAddGlobalScript.BackColor = System.Drawing.Color.Transparent
        Me.lnkAddGlobalScript.Location = New System.Drawing.Point(3, 234)
        Me.lnkAddGlobalScript.Name = "lnkAddGlobalScript"
        Me.lnkAddGlobalScript.Size = New System.Drawing.Size(89, 13)
        Me.lnkAddGlobalScript.TabIndex = 3
        Me.lnkAddGlobalScript.TabStop = True
        Me.lnkAddGlobalScript.Text = "Add Global Script"
        '
        'lnkGlobalScript
        '
        Me.lnkGlobalScript.AutoSize = True
        Me.lnkGlobalScript.BackColor = System.Drawing.Color.Transparent
        Me.lnkGlobalScript.Location = New System.Drawing.Point(507, 13)
        Me.lnkGlobalScript.Name = "lnkGlobalScript"
        Me.lnkGlobalScript.Size = New System.Drawing.Size(88, 13)
        Me.lnkGlobalScript.TabIndex = 1
        Me.lnkGlobalScript.TabStop = True
        Me.lnkGlobalScript.Text = "Edit Global Script"
        Me.lnkGlobalScript.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(3, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(354, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Global script allow you to write code based on certain global ACT! events."
        '
        'UltraExplorerBarContainerControl2
        '
        Me.UltraExplorerBarContainerControl2.Controls.Add(Me.Label2)
        Me.UltraExplorerBarContainerControl2.Location = New System.Drawing.Point(28, 362)
        Me.UltraExplorerBarContainerControl2.Name = "UltraExplorerBarContainerControl2"
        Me.UltraExplorerBarContainerControl2.Size = New System.Drawing.Size(625, 50)
        Me.UltraExplorerBarContainerControl2.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(3, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(619, 42)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Custom table screen scripts provide a way to write custom code that runs within a" & _
            " custom table screen.  To modify these scripts, click on the Scripting button wh" & _
            "ile editing a screen."
        '
        'UltraExplorerBar1
        '
        Appearance2.BackColor = System.Drawing.Color.White
        Appearance2.BackColor2 = System.Drawing.Color.White
        Me.UltraExplorerBar1.Appearance = Appearance2
        Me.UltraExplorerBar1.Controls.Add(Me.UltraExplorerBarContainerControl1)
        Me.UltraExplorerBar1.Controls.Add(Me.UltraExplorerBarContainerControl2)
        Me.UltraExplorerBar1.Dock = System.Windows.Forms.DockStyle.Fill
        UltraExplorerBarGroup1.Container = Me.UltraExplorerBarContainerControl1
        Appearance11.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer))
        UltraExplorerBarGroup1.Settings.AppearancesSmall.ActiveAppearance = Appearance11
        Appearance12.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer))
        UltraExplorerBarGroup1.Settings.AppearancesSmall.Appearance = Appearance12
        Appearance23.BackColor = System.Drawing.Color.Gainsboro
        Appearance23.BackColor2 = System.Drawing.Color.LightGray
        Appearance23.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        UltraExplorerBarGroup1.Settings.AppearancesSmall.HeaderAppearance = Appearance23
        UltraExplorerBarGroup1.Settings.ContainerHeight = 254
        UltraExplorerBarGroup1.Text = "Global Script"
        UltraExplorerBarGroup2.Container = Me.UltraExplorerBarContainerControl2
        Appearance21.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer))
        UltraExplorerBarGroup2.Settings.AppearancesSmall.ActiveAppearance = Appearance21
        Appearance22.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer))
        UltraExplorerBarGroup2.Settings.AppearancesSmall.Appearance = Appearance22
        Appearance19.BackColor = System.Drawing.Color.Gainsboro
        Appearance19.BackColor2 = System.Drawing.Color.LightGray
        Appearance19.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        UltraExplorerBarGroup2.Settings.AppearancesSmall.HeaderAppearance = Appearance19
        UltraExplorerBarGroup2.Settings.ContainerHeight = 50
        UltraExplorerBarGroup2.Text = "Custom Table Screen Scripts"
        Me.UltraExplorerBar1.Groups.AddRange(New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup() {UltraExplorerBarGroup1, UltraExplorerBarGroup2})
        Me.UltraExplorerBar1.GroupSettings.Style = Infragistics.Win.UltraWinExplorerBar.GroupStyle.ControlContainer
        Me.UltraExplorerBar1.Location = New System.Drawing.Point(0, 0)
        Me.UltraExplorerBar1.Name = "UltraExplorerBar1"
        Me.UltraExplorerBar1.Size = New System.Drawing.Size(674, 441)
        Me.UltraExplorerBar1.TabIndex = 0
        Me.UltraExplorerBar1.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'ManageScripts
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.UltraExplorerBar1)
        Me.Name = "ManageScripts"
        Me.Size = New System.Drawing.Size(674, 441)
        Me.UltraExplorerBarContainerControl1.ResumeLayout(False)
        Me.UltraExplorerBarContainerControl1.PerformLayout()
        CType(Me.grdScripts, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ScriptBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraExplorerBarContainerControl2.ResumeLayout(False)
        CType(Me.UltraExplorerBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraExplorerBar1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents UltraExplorerBar1 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar
    Friend WithEvents UltraExplorerBarContainerControl1 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents UltraExplorerBarContainerControl2 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents ScriptBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents lnkGlobalScript As System.Windows.Forms.LinkLabel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lnkAddGlobalScript As System.Windows.Forms.LinkLabel
    Friend WithEvents grdScripts As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents lnkDeleteScript As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkLockScript As System.Windows.Forms.LinkLabel
End Class
