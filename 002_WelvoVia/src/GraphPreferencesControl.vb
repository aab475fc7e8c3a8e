''' <summary>
''' Editing panel for a chart's settings, tied to the GraphControl and data component passed to the
''' constructor. On load it copies the graph's value function, graph type, flags, legend position
''' and target into the controls, and fills the category, group and value lists through LoadFields.
''' Legend, target, smart-break, value-label and 3D changes are pushed to the graph at once and
''' redrawn, and graph type is pushed at once without a redraw. Field and value-function choices are
''' written back only when the panel is removed from its parent, and only those differences call
''' SetHasChanged.
''' </summary>
Public Class GraphPreferencesControl
    Inherits BaseDisplayStyleProperties

    ''' <summary>
    ''' Graph whose settings this panel reads on load and writes back to; every handler below
    ''' dereferences it.
    ''' </summary>
    Private _ParentGraphControl As GraphControl
    ''' <summary>
    ''' Source of the field lists and default graph fields; when it is Nothing the Load handler
    ''' fills nothing.
    ''' </summary>
    Private _Component As IDataComponent

    ''' <summary>
    ''' Designer-only constructor: both references stay Nothing, so the Load handler skips all
    ''' population.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Stores the graph and component that the Load handler and LoadFields read from.
    ''' </summary>
    Public Sub New(ByVal ParentGraphControl As GraphControl, ByVal Component As IDataComponent)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        _ParentGraphControl = ParentGraphControl
        _Component = Component

    End Sub

    Public ReadOnly Property ParentGraphControl() As GraphControl
        Get
            Return _ParentGraphControl
        End Get
    End Property

    Private ReadOnly Property Component() As IDataComponent
        Get
            Return _Component
        End Get
    End Property

    Private Sub GraphPreferences_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Set before any items are added so every entry, including the blank placeholder, is shown
        ' by its DisplayName.
        cboCategory.DisplayMember = "DisplayName"
        cboGroup.DisplayMember = "DisplayName"
        cboValue.DisplayMember = "DisplayName"

        If Not Component Is Nothing Then

            ' Runs before chkUseShortFieldList is set further down, so it uses the box's current
            ' state; if the later assignment changes the box, its CheckedChanged handler calls
            ' LoadFields again.
            Call LoadFields()

            Select Case ParentGraphControl.ValueFunction
                Case GraphControl.ValueFunctions.Average
                    optAverage.Checked = True
                Case GraphControl.ValueFunctions.Count
                    optCount.Checked = True
                Case GraphControl.ValueFunctions.Sum
                    optSum.Checked = True
                ' Any other function value is shown as Count, which also disables and clears the
                ' value list through optCount_CheckedChanged.
                Case Else
                    optCount.Checked = True
            End Select

            ' Checking a button raises optGraph_CheckedChanged, which writes GraphType back to the
            ' graph and swaps the preview image; if no case matches, no graph button is checked.
            If ParentGraphControl.GraphType = GraphControl.GraphTypes.Bar Then
                optBarGraph.Checked = True
            ElseIf ParentGraphControl.GraphType = GraphControl.GraphTypes.Pie Then
                optPieGraph.Checked = True
            ElseIf ParentGraphControl.GraphType = GraphControl.GraphTypes.Donut Then
                optDonutGraph.Checked = True
            ElseIf ParentGraphControl.GraphType = GraphControl.GraphTypes.Funnel Then
                optFunnelGraph.Checked = True
            ElseIf ParentGraphControl.GraphType = GraphControl.GraphTypes.Line Then
                optLineGraph.Checked = True
            End If

            chkUseSmartBreaks.Checked = ParentGraphControl.UseSmartBreaks
            chkShowValues.Checked = ParentGraphControl.ShowValues
            chkUse3D.Checked = ParentGraphControl.Use3D
            ' Ticked only when the component offers at least one short-list field and the graph is
            ' set to use the short list.
            chkUseShortFieldList.Checked = ((ParentGraphControl.Component.GraphShortFieldList.Count > 0) And (ParentGraphControl.UseShortFieldList))
            If ParentGraphControl.LegendPosition = GraphControl.LegendPositions.Bottom Then
                optBottom.Checked = True
            ElseIf ParentGraphControl.LegendPosition = GraphControl.LegendPositions.TopRight Then
                optRight.Checked = True
            End If
            ' Assigning these raises the target handlers, which write the same values back and
            ' redraw the chart.
            txtTarget.Value = ParentGraphControl.Target
            pnlTargetColor.BackColor = ParentGraphControl.TargetColor
            ToolTip1.SetToolTip(chkUseSmartBreaks, "Smart breaks will help to break up a bar chart that has as large range of data.  Your chart will skip a range of values in the middle so that your smaller bars are more visible.")
            ToolTip1.SetToolTip(optLineGraph, "Line graphs are only available when the Group selection above is set to a Date field.")

        End If

    End Sub

    ''' <summary>
    ''' Rebuilds all three lists from the component and selects the entries that match the graph's
    ''' current fields. Category and group come from either the short or the full field list; value
    ''' always comes from the full list, numeric fields only. Matching uses Table and DisplayName,
    ''' not object identity.
    ''' </summary>
    Private Sub LoadFields()

        cboCategory.Items.Clear()
        cboGroup.Items.Clear()
        cboValue.Items.Clear()

        ' Index 0 of each list is a blank placeholder so the user can pick no field;
        ' GraphPreferences_ParentChanged turns an empty-named selection back into Nothing.
        cboCategory.Items.Add(New BlankField())
        cboGroup.Items.Add(New BlankField())
        cboValue.Items.Add(New BlankField())

        Dim Fields As ICollection

        Try

            ' Chooses the source for category and group; the value list further down ignores this
            ' choice.
            If chkUseShortFieldList.Checked Then

                Fields = Component.GraphShortFieldList

            Else

                Fields = Component.Fields

            End If

        Catch ex As MissingMethodException

            ' Reached when the component's runtime type lacks one of these members; after the
            ' message, the lists hold only the blank placeholders and nothing is selected.
            MsgBox("Your version of WelvoVia Designer is out of date.  You must upgrade to the latest version for this to work. " & _
            " http://www.vendor.example/products/downloads.htm", MsgBoxStyle.Information)
            Exit Sub

        End Try

        If Not Fields Is Nothing Then


            Dim Field As IField

            For Each Field In Fields

                If Not Field Is Nothing Then

                    Try

                        If Not ParentGraphControl.CategoryField Is Nothing Then

                            ' On a match the graph's own field object is added instead of the
                            ' listed one. GraphPreferences_ParentChanged compares with Is, so an
                            ' unchanged choice is then the same reference and does not mark the
                            ' settings as changed.
                            If Field.Table = ParentGraphControl.CategoryField.Table AndAlso Field.DisplayName = ParentGraphControl.CategoryField.DisplayName Then

                                cboCategory.Items.Add(ParentGraphControl.CategoryField)
                                cboCategory.SelectedItem = ParentGraphControl.CategoryField

                            Else

                                cboCategory.Items.Add(Field)

                            End If

                        Else

                            cboCategory.Items.Add(Field)

                        End If

                        If Not ParentGraphControl.GroupField Is Nothing Then

                            ' Same substitution as for category, done separately so one field can
                            ' be matched in both lists.
                            If Field.Table = ParentGraphControl.GroupField.Table AndAlso Field.DisplayName = ParentGraphControl.GroupField.DisplayName Then

                                cboGroup.Items.Add(ParentGraphControl.GroupField)
                                cboGroup.SelectedItem = ParentGraphControl.GroupField

                            Else

                                cboGroup.Items.Add(Field)

                            End If

                        Else

                            cboGroup.Items.Add(Field)

                        End If

                    Catch ex As NullReferenceException

                        ' A null found while comparing skips the rest of this field: if it occurs
                        ' in the category check, the field is added to neither list, and if it
                        ' occurs in the group check, it is only in the category list.
                        MsgBox("Invalid Field!", MsgBoxStyle.Critical)

                    End Try

                End If

            Next

        End If

        ' Always the full field list, whatever the short-list box says, so the value choices do
        ' not change when it is toggled.
        For Each Field As IField In Component.Fields

            If Field.IsNumeric Then

                If Not ParentGraphControl.ValueField Is Nothing Then

                    If Field.Table = ParentGraphControl.ValueField.Table AndAlso Field.DisplayName = ParentGraphControl.ValueField.DisplayName Then

                        cboValue.Items.Add(ParentGraphControl.ValueField)
                        cboValue.SelectedItem = ParentGraphControl.ValueField

                    Else

                        cboValue.Items.Add(Field)

                    End If

                Else

                    cboValue.Items.Add(Field)

                End If

            End If

        Next

        ' Component defaults are applied only when neither category nor group matched the graph's
        ' current fields. A matched value field does not block this, and the value default may
        ' then replace it.
        If cboCategory.SelectedItem Is Nothing AndAlso cboGroup.SelectedItem Is Nothing AndAlso Not Component.DefaultGraphCategoryField Is Nothing Then

            ' Scans every entry without stopping, so if two entries share DisplayName and Table,
            ' the last one stays selected.
            For i As Integer = 0 To (cboCategory.Items.Count - 1)

                Dim Field As IField = CType(cboCategory.Items(i), IField)

                If Not Component.DefaultGraphCategoryField Is Nothing AndAlso Field.DisplayName = Component.DefaultGraphCategoryField.DisplayName AndAlso Field.Table = Component.DefaultGraphCategoryField.Table Then

                    cboCategory.SelectedItem = Field

                End If

            Next

            For i As Integer = 0 To (cboGroup.Items.Count - 1)

                Dim Field As IField = CType(cboGroup.Items(i), IField)

                If Not Component.DefaultGraphGroupField Is Nothing AndAlso Field.DisplayName = Component.DefaultGraphGroupField.DisplayName AndAlso Field.Table = Component.DefaultGraphGroupField.Table Then

                    cboGroup.SelectedItem = Field

                End If

            Next

            For i As Integer = 0 To (cboValue.Items.Count - 1)

                Dim Field As IField = CType(cboValue.Items(i), IField)

                If Not Component.DefaultGraphValueField Is Nothing AndAlso Field.DisplayName = Component.DefaultGraphValueField.DisplayName AndAlso Field.Table = Component.DefaultGraphValueField.Table Then

                    cboValue.SelectedItem = Field

                End If

            Next

        End If

    End Sub

    ''' <summary>
    ''' Commits field and function choices to the graph. It runs on every parent change but acts
    ''' only on detachment.
    ''' </summary>
    Private Sub GraphPreferences_ParentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ParentChanged

        ' Only when the panel has just been removed from its container; attaching does nothing
        ' here.
        If CType(sender, System.Windows.Forms.Control).Parent Is Nothing Then

            ' An entry with an empty Name counts as no selection, so the graph receives Nothing
            ' instead of the placeholder.
            If Not cboCategory.SelectedItem Is Nothing AndAlso CType(cboCategory.SelectedItem, IField).Name = "" Then

                cboCategory.SelectedItem = Nothing

            End If

            If Not cboGroup.SelectedItem Is Nothing AndAlso CType(cboGroup.SelectedItem, IField).Name = "" Then

                cboGroup.SelectedItem = Nothing

            End If

            If Not cboValue.SelectedItem Is Nothing AndAlso CType(cboValue.SelectedItem, IField).Name = "" Then

                cboValue.SelectedItem = Nothing

            End If

            ' Reference comparison: a re-selected graph field is the same object added by
            ' LoadFields, so only a real change sets the field and flags the settings.
            If Not ParentGraphControl.CategoryField Is cboCategory.SelectedItem Then

                ParentGraphControl.CategoryField = CType(cboCategory.SelectedItem, IField)
                Call SetHasChanged(True)

            End If

            If Not ParentGraphControl.GroupField Is cboGroup.SelectedItem Then

                ParentGraphControl.GroupField = CType(cboGroup.SelectedItem, IField)
                Call SetHasChanged(True)

            End If

            If Not ParentGraphControl.ValueField Is cboValue.SelectedItem Then

                ParentGraphControl.ValueField = CType(cboValue.SelectedItem, IField)
                Call SetHasChanged(True)

            End If

            ' Exactly one function button applies; if none is checked, ValueFunction is left as it
            ' is.
            If optCount.Checked Then

                If ParentGraphControl.ValueFunction <> GraphControl.ValueFunctions.Count Then

                    ParentGraphControl.ValueFunction = GraphControl.ValueFunctions.Count
                    Call SetHasChanged(True)

                End If

            ElseIf optSum.Checked Then

                If ParentGraphControl.ValueFunction <> GraphControl.ValueFunctions.Sum Then

                    Call SetHasChanged(True)
                    ParentGraphControl.ValueFunction = GraphControl.ValueFunctions.Sum

                End If

            ElseIf optAverage.Checked Then

                If ParentGraphControl.ValueFunction <> GraphControl.ValueFunctions.Average Then

                    Call SetHasChanged(True)
                    ParentGraphControl.ValueFunction = GraphControl.ValueFunctions.Average

                End If

            End If

            ' These flags were already pushed live by their CheckedChanged handlers; they are
            ' written again without SetHasChanged, so they never mark the settings as changed.
            If ParentGraphControl.UseSmartBreaks <> chkUseSmartBreaks.Checked Then

                ParentGraphControl.UseSmartBreaks = chkUseSmartBreaks.Checked

            End If

            If ParentGraphControl.ShowValues <> chkShowValues.Checked Then

                ParentGraphControl.ShowValues = chkShowValues.Checked

            End If

            If ParentGraphControl.Use3D <> chkUse3D.Checked Then

                ParentGraphControl.Use3D = chkUse3D.Checked

            End If

            ' Written only here, not when toggled, so the graph keeps its old short-list setting
            ' until the panel is detached.
            If ParentGraphControl.UseShortFieldList <> chkUseShortFieldList.Checked Then

                ParentGraphControl.UseShortFieldList = chkUseShortFieldList.Checked

            End If

        End If

    End Sub

    Private Sub btnCategoryHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCategoryHelp.Click

        MsgBox("The category field will determine which bars or slices you will see.  Each value in this field will have it's own bar or slice color.  The most common field to choose is Record Manager.", MsgBoxStyle.Information)

    End Sub

    Private Sub btnGroupHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGroupHelp.Click

        MsgBox("The group field is optional.  It will group your category bars together, resulting in multiple groups of bars.  A common use for the group field is to see bars grouped by State.  If you choose to display a line graph, then choose a date field here (ie: Create Date) to see you how your data changed over time.", MsgBoxStyle.Information)

    End Sub

    Private Sub btnValueHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnValueHelp.Click

        MsgBox("Select how you want your data totalled.  If you select count, it will show you how many of each item there are.  If you choose sum, you must select a field from the list below and it will sum up that field.  If you choose average, it will show you the average value in that field.", MsgBoxStyle.Information)

    End Sub

    ''' <summary>
    ''' Count needs no value field; clearing the selection makes the detach step write Nothing as
    ''' ValueField.
    ''' </summary>
    Private Sub optCount_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCount.CheckedChanged

        If optCount.Checked = True Then

            cboValue.Enabled = False
            cboValue.SelectedIndex = -1

        End If

    End Sub

    ''' <summary>
    ''' Re-enables the list but does not restore a selection cleared by choosing Count.
    ''' </summary>
    Private Sub optSum_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSum.CheckedChanged

        cboValue.Enabled = True

    End Sub

    Private Sub optAverage_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAverage.CheckedChanged

        cboValue.Enabled = True

    End Sub

    ''' <summary>
    ''' One handler serves all five buttons. CheckedChanged fires both for the button losing the
    ''' check and the one gaining it, so it reads which button is checked instead of using sender,
    ''' and a single switch applies the new type twice.
    ''' </summary>
    Private Sub optGraph_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optBarGraph.CheckedChanged, optPieGraph.CheckedChanged, optLineGraph.CheckedChanged, optFunnelGraph.CheckedChanged, optDonutGraph.CheckedChanged

        If optBarGraph.Checked = True Then

            ParentGraphControl.GraphType = GraphControl.GraphTypes.Bar
            cboGroup.Enabled = True
            picPreview.Image = My.Resources.SingleBars
            grpTarget.Enabled = True

        ElseIf optPieGraph.Checked = True Then

            ParentGraphControl.GraphType = GraphControl.GraphTypes.Pie
            cboGroup.Enabled = True
            picPreview.Image = My.Resources.SinglePie
            grpTarget.Enabled = False

        ElseIf optDonutGraph.Checked = True Then

            ParentGraphControl.GraphType = GraphControl.GraphTypes.Donut
            cboGroup.Enabled = True
            picPreview.Image = My.Resources.SingleDonut
            grpTarget.Enabled = False

        ElseIf optFunnelGraph.Checked = True Then

            ' Leaves cboGroup enabled or disabled as it was; the target group is enabled only for
            ' bar and line.
            ParentGraphControl.GraphType = GraphControl.GraphTypes.Funnel
            picPreview.Image = My.Resources.SingleFunnel
            grpTarget.Enabled = False

        ElseIf optLineGraph.Checked = True Then

            ParentGraphControl.GraphType = GraphControl.GraphTypes.Line
            cboGroup.Enabled = True
            picPreview.Image = My.Resources.SingleLine
            grpTarget.Enabled = True

        End If

    End Sub

    Private Sub chkUseSmartBreaks_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseSmartBreaks.CheckedChanged

        ' Applied and redrawn at once, so the chart previews the change before the panel is
        ' detached.
        ParentGraphControl.UseSmartBreaks = chkUseSmartBreaks.Checked
        Call ParentGraphControl.RefreshChart()

    End Sub

    Private Sub chkShowValues_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowValues.CheckedChanged

        ParentGraphControl.ShowValues = chkShowValues.Checked
        Call ParentGraphControl.RefreshChart()

    End Sub

    Private Sub chkUse3D_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUse3D.CheckedChanged

        ParentGraphControl.Use3D = chkUse3D.Checked
        Call ParentGraphControl.RefreshChart()

    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click

        ' BaseType is compared exactly, so only forms derived directly from PopupForm are kept
        ' from closing while the modal help is open.
        If ParentForm.GetType.BaseType Is GetType(PopupForm) Then

            CType(ParentForm, PopupForm).AllowClose = False

        End If

        Dim Help As New GraphHelp

        Help.ShowDialog(Me)
        Help.Dispose()

        ' Closing is allowed again once the dialog returns.
        If ParentForm.GetType.BaseType Is GetType(PopupForm) Then

            CType(ParentForm, PopupForm).AllowClose = True

        End If

    End Sub

    Private Sub optRight_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optRight.CheckedChanged

        ' Legend position is applied and redrawn at once and is not revisited on detach.
        ParentGraphControl.LegendPosition = GraphControl.LegendPositions.TopRight
        ParentGraphControl.RefreshChart()

    End Sub

    Private Sub optBottom_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optBottom.CheckedChanged

        ParentGraphControl.LegendPosition = GraphControl.LegendPositions.Bottom
        ParentGraphControl.RefreshChart()

    End Sub

    Private Sub txtTarget_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTarget.ValueChanged

        ' The control's value is converted to a 64-bit integer for the graph's Target and redrawn
        ' at once.
        ParentGraphControl.Target = Convert.ToInt64(txtTarget.Value)
        ParentGraphControl.RefreshChart()

    End Sub

    Private Sub pnlTargetColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pnlTargetColor.Click

        Dim ColorDlg As New ColorDialog

        ' The dialog starts on the current colour; on Cancel, neither the swatch nor the graph
        ' changes.
        ColorDlg.Color = pnlTargetColor.BackColor
        If ColorDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then

            pnlTargetColor.BackColor = ColorDlg.Color
            ParentGraphControl.TargetColor = ColorDlg.Color
            ParentGraphControl.RefreshChart()

        End If

    End Sub

    Private Sub chkUseShortFieldList_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseShortFieldList.CheckedChanged

        ' Rebuilds the lists from the short or full field list; the graph's current fields are
        ' re-selected wherever they still appear.
        Call LoadFields()

    End Sub

End Class
