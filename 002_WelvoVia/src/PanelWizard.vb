''' <summary>
''' Runs a tabbed wizard that sets up a dashboard panel: the user picks a data component, then a
''' display style, and the wizard fills in a default title. Next and Previous go through ChangeTab,
''' which checks and applies the page being left. Setting SelectedIndex then raises
''' TabControl_SelectedIndexChanged, which rebuilds the page being entered. The Panel property is
''' the shared state: the component page may replace it with a new panel from PanelFactory, and the
''' display page writes its DisplayStyle. Panel must be set before the form loads, because Load
''' reads its dashboard settings.
''' </summary>
Public Class PanelWizard

    ''' <summary>
    ''' Compared with a button's Text in optComponent_CheckedChanged to show the description for
    ''' going on without a data source.
    ''' </summary>
    Private Const OTHERTEXT As String = "Other-(Contact Details/Calendar)"

    Private optComponents As New ArrayList
    ''' <summary>
    ''' The panel being configured; ChangeTab can replace it when it is Nothing or a BlankPanel.
    ''' </summary>
    Private _Panel As BasePanel
    Public Property Panel() As BasePanel
        Get
            Return _Panel
        End Get
        Set(ByVal value As BasePanel)
            _Panel = value
        End Set
    End Property


#Region "LoadingDisplay"

    ''' <summary>
    ''' Shown when leaving the Display page, hidden each time a tab is entered, and disposed on
    ''' FormClosing.
    ''' </summary>
    Private LoadingProgress As New LoadingProgress

#End Region

#Region "Supporting Class"
    ''' <summary>
    ''' One row of the component list; a component with MultiNames gives one pair per name, and all
    ''' of those pairs share the same component instance, with IsMulti set.
    ''' </summary>
    Private Class ComponentNamePair
        Public Component As IDataComponent
        Public Name As String
        Public IsMulti As Boolean
    End Class
    ''' <summary>
    ''' Orders pairs by Name using VB string comparison, ascending; equal names return 0.
    ''' </summary>
    Public Class CompareComponentNamePair
        Implements System.Collections.IComparer
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim tx, ty As ComponentNamePair
            tx = CType(x, ComponentNamePair)
            ty = CType(y, ComponentNamePair)
            If tx.Name > ty.Name Then
                Return 1
            ElseIf tx.Name < ty.Name Then
                Return -1
            Else : Return 0
            End If
        End Function
    End Class

#End Region

#Region "Wizard Navigation"
    ''' <summary>
    ''' Rebuilds the page just entered, chosen by the tab's Text rather than its index.
    ''' </summary>
    Private Sub TabControl_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl.SelectedIndexChanged
        Me.LoadingProgress.Hide()
        ' Pixel height of each generated display-style radio button.
        Dim DisplayTypeControlHeight As Integer = 17
        Select Case TabControl.SelectedTab.Text
            Case "Welcome"
            Case "Component"
                ' The list is rebuilt on every visit, so old groups are cleared first to avoid
                ' duplicates.
                lstComponents.Groups.Clear()

                Dim displaygroups As New ArrayList
                Dim displays As New Hashtable

                Dim componentType As Type
                ' Each registered type gets a fresh instance through Activator.CreateInstance, so
                ' it needs a parameterless constructor, and the instances differ from those made
                ' on earlier visits.
                For Each componentType In Globals.PluginController.Components

                    Dim component As IDataComponent = CType(Activator.CreateInstance(componentType), IDataComponent)

                    If component.IsAllowed AndAlso Not component.IsDepricated Then
                        ' displays maps a group name to its list of pairs; displaygroups records
                        ' each new group name once so the names can be sorted.
                        If Not displays.ContainsKey(component.DisplayGroup) Then
                            displays.Add(component.DisplayGroup, New ArrayList())
                            displaygroups.Add(component.DisplayGroup)
                        End If
                        ' A component with names A and B gives two items, A and B, both tagged
                        ' with pairs that point to the same component.
                        If (component.MultiNames IsNot Nothing AndAlso component.MultiNames.Count > 0) Then
                            Dim p As NameDescriptionPair
                            For Each p In component.MultiNames
                                Dim datacomp As New ComponentNamePair
                                datacomp.Component = component
                                datacomp.Name = p.Name
                                datacomp.IsMulti = True
                                CType(displays.Item(component.DisplayGroup), ArrayList).Add(datacomp)
                            Next
                        Else
                            Dim datacomp As New ComponentNamePair
                            datacomp.Component = component
                            datacomp.Name = component.Name
                            datacomp.IsMulti = False
                            CType(displays.Item(component.DisplayGroup), ArrayList).Add(datacomp)
                        End If
                    End If
                Next
                ' Groups are sorted by name; items inside a group keep the order the plugins were
                ' listed in.
                displaygroups.Sort()
                Dim group As String
                For Each group In displaygroups
                    Dim isactive As Boolean = False
                    Dim explorer As New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
                    explorer.Text = group
                    explorer.Key = group

                    Me.lstComponents.Groups.Add(explorer)
                    Dim p As ComponentNamePair
                    For Each p In CType(displays.Item(group), IEnumerable)
                        Dim item As New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem
                        item.Text = p.Name
                        item.Tag = p
                        item.Settings.AppearancesSmall.CheckedAppearance.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
                        explorer.Items.Add(item)

                        ' A multi item is made active when the panel's component name equals the
                        ' item name, and the panel has either no selected multi name or one with
                        ' that same name; it is not checked or made ActiveItem.
                        If p.IsMulti Then
                            If Not Panel Is Nothing Then
                                If Not Panel.Component Is Nothing AndAlso Panel.Component.Name = p.Name _
                                AndAlso (Panel.Component.SelectedMultiName Is Nothing OrElse Not Panel.Component.SelectedMultiName Is Nothing AndAlso Panel.Component.SelectedMultiName.Name = p.Name) Then
                                    item.Active = True
                                    isactive = True
                                End If
                            End If
                        Else
                            ' A single item that matches is checked and made the list's
                            ' ActiveItem, so GetSelectedComponent returns it without a new click.
                            If Not Panel Is Nothing Then
                                If Not Panel.Component Is Nothing AndAlso Panel.Component.Name = p.Name Then
                                    item.Active = True
                                    item.Checked = True
                                    lstComponents.ActiveItem = item
                                    isactive = True
                                End If
                            End If
                        End If
                    Next
                    ' Only groups that hold the panel's current choice open expanded.
                    explorer.Expanded = isactive
                Next
            Case "Display"
                ' Next stays off until a style is checked, either restored from the panel below or
                ' picked by the user.
                btnNext.Enabled = False
                ' Handlers are detached before the old buttons are disposed.
                ClearDisplayStyles()
                ' Disposing a control removes it from its parent's collection, so taking index 0
                ' each time empties the panel.
                Do While pnlDisplayTypes.Controls.Count > 0
                    pnlDisplayTypes.Controls(0).Dispose()
                Loop
                pnlDisplayTypes.Controls.Clear()
                Dim displayType As Type
                For Each displayType In Globals.PluginController.DisplayTypes
                    Dim display As BaseDisplayStyle = CType(Activator.CreateInstance(displayType), BaseDisplayStyle)
                    ' Only styles that accept the current panel get a button.
                    If display.IsDisplayStyleAllowed(Me.Panel) Then
                        Dim btn As New RadioButton
                        btn.Height = DisplayTypeControlHeight
                        btn.Text = display.StyleType
                        AddHandler btn.CheckedChanged, AddressOf optDisplayType_CheckedChanged
                        ' When the panel already uses a style with this StyleType, that existing
                        ' instance becomes the tag, so its settings are kept; otherwise the fresh
                        ' instance is used.
                        If Not Panel Is Nothing AndAlso Not Panel.DisplayStyle Is Nothing AndAlso Panel.DisplayStyle.StyleType = btn.Text Then
                            btn.Tag = Panel.DisplayStyle
                            btn.Checked = True
                            btnNext.Enabled = True
                        Else
                            btn.Tag = display
                        End If
                        pnlDisplayTypes.Controls.Add(btn)
                    End If
                Next
                ' Called directly so the checked style's properties control appears; with no
                ' checked button the sender is Nothing and the handler only clears the properties
                ' area.
                optDisplayType_CheckedChanged(GetSelectedDisplayStyle(), Nothing)
            Case "Finish"
                ' A default title is set only when the title is empty: component "Sales" and style
                ' "Chart" give "Sales Chart"; with only one of them set, that name alone is used.
                If Panel.Title = "" Then
                    If Not Panel.Component Is Nothing AndAlso Not Panel.DisplayStyle Is Nothing Then
                        Panel.Title = Panel.Component.Name & " " & Panel.DisplayStyle.StyleType
                    ElseIf Not Panel.Component Is Nothing Then
                        Panel.Title = Panel.Component.Name
                    ElseIf Not Panel.DisplayStyle Is Nothing Then
                        Panel.Title = Panel.DisplayStyle.StyleType
                    End If
                End If
                btnOK.Enabled = True
        End Select
    End Sub
    ''' <summary>
    ''' Each control in pnlComponents is cast to RadioButton, so the panel must hold only radio
    ''' buttons.
    ''' </summary>
    Private Sub ClearComponentButtons()
        Dim btn As RadioButton
        For Each btn In pnlComponents.Controls
            RemoveHandler btn.CheckedChanged, AddressOf optComponent_CheckedChanged
        Next
    End Sub
    Private Sub ClearDisplayStyles()
        Dim btn As RadioButton
        For Each btn In pnlDisplayTypes.Controls
            RemoveHandler btn.CheckedChanged, AddressOf optDisplayType_CheckedChanged
        Next
    End Sub
    ''' <summary>
    ''' Applies the page named by CurrentPage, then moves to NewPageIndex unless that page set
    ''' ShowWarningForChange.
    ''' </summary>
    Private Sub ChangeTab(ByVal CurrentPage As String, ByVal NewPageIndex As Integer)
        Dim ShowWarningForChange As Boolean = False
        Dim wasdifferent As Boolean
        Select Case CurrentPage

            Case "Welcome"

            Case "Component"
                If Not GetSelectedComponent() Is Nothing Then


                    'populate the lastSelectedNamePair variable
                    Dim theComp As IDataComponent = GetSelectedComponent.Component
                    Dim lastSelectedNamePair As NameDescriptionPair = Nothing
                    ' Finds the multi name matching the selected item's text and records it as the
                    ' component's SelectedMultiName.
                    If Not theComp Is Nothing AndAlso Not theComp.MultiNames Is Nothing Then
                        For Each p As NameDescriptionPair In theComp.MultiNames
                            If p.Name = GetSelectedComponent.Name Then
                                lastSelectedNamePair = p
                                theComp.SelectedMultiName = p
                            End If
                        Next
                    End If

                    ' A new panel is made only when there is none or it is a BlankPanel; its type
                    ' comes from the component's PanelType, or "ACT Panel" when the pair has no
                    ' component.
                    If _Panel Is Nothing OrElse _Panel.GetType Is GetType(BlankPanel) Then
                        If Not theComp Is Nothing Then
                            _Panel = CType(PanelFactory.CreateNewPanel(Globals.PluginController.GetPanelType(theComp.PanelType)), BasePanel)
                        Else
                            _Panel = PanelFactory.CreateNewPanel(Globals.PluginController.GetPanelType("ACT Panel"))
                        End If
                    End If
                    ' This compares component types, since the list is rebuilt with new instances
                    ' on each visit. A different component clears the display style below, because
                    ' styles are allowed per panel.
                    wasdifferent = Me.Panel.Component IsNot GetSelectedComponent.Component AndAlso _
                        (Me.Panel.Component Is Nothing OrElse GetSelectedComponent.Component Is Nothing OrElse _
                        Me.Panel.Component.GetType IsNot GetSelectedComponent.Component.GetType)
                    ' The component is assigned before its properties dialog opens, so the dialog
                    ' edits the component the panel now holds.
                    Me.Panel.Component = GetSelectedComponent.Component

                    If Not Me.Panel.Component Is Nothing Then
                        If Not Me.Panel.Component.PropertiesForm Is Nothing Then
                            Panel.Component.PropertiesForm.StartPosition = FormStartPosition.CenterParent
                            Panel.Component.PropertiesForm.TopMost = True
                            ' Any result other than OK keeps the wizard on the Component page,
                            ' although the component stays assigned to the panel.
                            If Not Me.Panel.Component.PropertiesForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                                ShowWarningForChange = True
                            End If
                        End If
                    End If

                    If wasdifferent Then
                        Me.Panel.DisplayStyle = Nothing
                    End If
                Else
                    ' With no active item the page change is blocked.
                    ShowWarningForChange = True
                    MsgBox("You must select a component!", MsgBoxStyle.Exclamation)
                End If

            Case "Display"
                ' Shown here and hidden when the next page is entered; the old properties control
                ' is removed from the host panel.
                Me.LoadingProgress.Show()
                pnlDisplayProperties.Controls.Clear()

            Case "Finish"

        End Select
        If Not ShowWarningForChange Then
            ' With four tabs, moving to index 3 turns Next off, and moving to index 0 turns
            ' Previous off.
            If NewPageIndex = Me.TabControl.TabPages.Count - 1 Then
                Me.btnNext.Enabled = False
            Else
                Me.btnNext.Enabled = True
            End If
            If NewPageIndex = 0 Then
                Me.btnPrevious.Enabled = False
            Else
                Me.btnPrevious.Enabled = True
            End If

            ' Setting the index raises SelectedIndexChanged, which builds the new page; setting
            ' the same index raises no event.
            Me.TabControl.SelectedIndex = NewPageIndex

        End If
    End Sub

    ''' <summary>
    ''' Returns the pair tagged on the list's active item, or Nothing when no item is active.
    ''' </summary>
    Private Function GetSelectedComponent() As ComponentNamePair
        If Not Me.lstComponents.ActiveItem Is Nothing Then
            Return CType(Me.lstComponents.ActiveItem.Tag, ComponentNamePair)
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Radio buttons in one container exclude each other, so this returns the one checked button,
    ''' or Nothing.
    ''' </summary>
    Private Function GetSelectedDisplayStyle() As RadioButton
        Dim btn As RadioButton
        For Each btn In Me.pnlDisplayTypes.Controls
            If btn.Checked Then
                Return btn
            End If
        Next
        Return Nothing
    End Function
    Private Sub btnNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNext.Click
        ' The upper bound is kept by ChangeTab, which turns Next off on the last page.
        If Me.TabControl.SelectedIndex < Me.TabControl.TabPages.Count Then
            ChangeTab(Me.TabControl.SelectedTab.Text, (Me.TabControl.SelectedIndex + 1))
        End If
    End Sub

    Private Sub btnPrevious_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrevious.Click

        If Me.TabControl.SelectedIndex > 0 Then
            ChangeTab(Me.TabControl.SelectedTab.Text, (Me.TabControl.SelectedIndex - 1))
        End If
    End Sub
#End Region

#Region "Control Events"
    ''' <summary>
    ''' Shows the description for a checked button; any exception while doing so leaves the
    ''' description box empty.
    ''' </summary>
    Private Sub optComponent_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        Try

            If CType(sender, RadioButton).Checked Then


                Dim selectedButton As Control
                selectedButton = CType(sender, Control)

                If selectedButton.Text = OTHERTEXT Then
                    txtComponentDescription.Text = "This option allows you to move on to a display type without selecting any particular data source.  This may be useful if you will be showing information from another panel, or if the display does not require a specific query."
                Else

                    If Not selectedButton.Tag Is Nothing Then
                        'populate the lastSelectedNamePair variable
                        Dim theComp As IDataComponent = GetSelectedComponent.Component
                        Dim lastSelectedNamePair As NameDescriptionPair = Nothing
                        If theComp.MultiNames IsNot Nothing AndAlso theComp.MultiNames.Count > 0 Then
                            For Each p As NameDescriptionPair In theComp.MultiNames
                                If p.Name = GetSelectedComponent.Name Then
                                    lastSelectedNamePair = p
                                    theComp.SelectedMultiName = p
                                    txtComponentDescription.Text = p.Description
                                End If
                            Next
                        Else
                            txtComponentDescription.Text = CType(selectedButton.Tag, IDataComponent).Description
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            txtComponentDescription.Text = ""
        End Try

    End Sub
    ''' <summary>
    ''' Runs both as a CheckedChanged handler and as a direct call; it stores the checked button's
    ''' style on the panel and hosts that style's properties control at the top-left.
    ''' </summary>
    Private Sub optDisplayType_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Clearing first means unchecking the old button empties the area, and checking the new
        ' one then fills it.
        pnlDisplayProperties.Controls.Clear()
        If Not sender Is Nothing Then
            If CType(sender, RadioButton).Checked Then
                If Not Panel Is Nothing Then

                    Panel.DisplayStyle = CType(sender.tag, BaseDisplayStyle)

                    Dim ctrl As Control = CType(sender.tag, BaseDisplayStyle).PropertiesControl
                    If Not ctrl Is Nothing Then
                        ctrl.Top = 0
                        ctrl.Left = 0
                        pnlDisplayProperties.Controls.Add(ctrl)
                    End If

                    Me.btnNext.Enabled = True
                End If
            End If
        End If
    End Sub
#End Region

#Region "Events"
    ''' <summary>
    ''' Hides and releases the progress display so it does not outlive the wizard.
    ''' </summary>
    Private Sub PanelWizard_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.LoadingProgress.Hide()
        Me.LoadingProgress.Dispose()
        Me.LoadingProgress = Nothing
    End Sub
#End Region

#Region "Load"
    Private Sub PanelWizard_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Moving the tab control up 21 pixels and shrinking the form by the same amount hides the
        ' tab headers, so only the buttons change pages.
        TabControl.Top = -21
        Me.Height -= 21
        rtbWelcome.Rtf = My.Resources.PanelWizardWelcome
        rtbFinish.Rtf = My.Resources.PanelWizardFinish


        ' Needs Panel.HostDashboard.ParentDashboard to be set; setting Checked here raises
        ' chkShowWelcome_CheckedChanged, which writes the same value back.
        chkShowWelcome.Checked = Panel.HostDashboard.ParentDashboard.ShowPanelWizardWelcome
        ' When the welcome page is turned off, the wizard opens straight on index 1.
        If Not chkShowWelcome.Checked Then ChangeTab("Welcome", 1)
    End Sub
    Private Sub chkShowWelcome_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowWelcome.CheckedChanged
        Panel.HostDashboard.ParentDashboard.ShowPanelWizardWelcome = chkShowWelcome.Checked
    End Sub
#End Region

#Region "Control Click"

    ''' <summary>
    ''' For multi items the name comes from GetSelectedComponent, so this relies on ActiveItem
    ''' already being e.Item when the event fires.
    ''' </summary>
    Private Sub lstComponents_ActiveItemChanged(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinExplorerBar.ItemEventArgs) Handles lstComponents.ActiveItemChanged

        Dim theComp As IDataComponent = CType(e.Item.Tag, ComponentNamePair).Component

        Dim lastSelectedNamePair As NameDescriptionPair = Nothing
        If theComp.MultiNames IsNot Nothing AndAlso theComp.MultiNames.Count > 0 Then
            For Each p As NameDescriptionPair In theComp.MultiNames
                If p.Name = GetSelectedComponent.Name Then
                    lastSelectedNamePair = p
                    theComp.SelectedMultiName = p
                    Me.txtComponentDescription.Text = p.Description
                End If
            Next
        Else
            Me.txtComponentDescription.Text = theComp.Description
        End If
    End Sub

    ''' <summary>
    ''' A double-click on an item acts like pressing Next.
    ''' </summary>
    Private Sub lstComponents_ItemDoubleClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinExplorerBar.ItemEventArgs) Handles lstComponents.ItemDoubleClick
        If Not Me.lstComponents.ActiveItem Is Nothing Then
            btnNext_Click(Nothing, Nothing)
        End If
    End Sub

#End Region

End Class
