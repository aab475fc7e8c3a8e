' Lets the user pick which dashboard panels to print, in what order and with which page breaks,
' set the print options, and then send the result to a printer, a print preview, a PDF or Excel.
' Every panel from the grid starts in lstControls; moving items into lstPrint and reordering them
' is mirrored into the provider's item list by SavePrintOrder after each edit. The provider lives
' on the parent dashboard, so its item list and PrintOptions outlast this dialog. The option
' controls write straight into PrintOptions as they change. Each output button installs an
' output-specific provider, refills its items from lstPrint, and calls Print.
Imports System.ComponentModel
Imports Infragistics.Shared
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Documents.Report
Imports Infragistics.Documents.Report.Report
Imports Infragistics.Documents.Report.Document.Pdf
Imports Infragistics.Win.UltraWinGrid.DocumentExport
Imports System.Xml.Xsl
Imports System.Xml.XPath
Imports System.IO
Imports WelvoVia.Ascend.Quamenix.Core
Imports System.Windows.Forms.ListView
Imports System.Runtime.InteropServices

Partial Public Class PrintSetup
    Inherits BaseDialog

#Region " PrintSetup Declarations"

    ''' <summary>
    ''' Grid whose panels are listed and whose parent dashboard holds the provider; Load
    ''' dereferences it at once, so it must be set before the dialog loads.
    ''' </summary>
    Private _DashboardGrid As DashboardGrid
    ''' <summary>
    ''' When True, SavePrintOrder does nothing, so list edits are not copied into the provider.
    ''' </summary>
    Private DoNotSave As Boolean

#End Region

#Region " PrintSetup Initializers & Overloads"

    ''' <summary>
    ''' Creates a PrinterPrintProvider on the dashboard only if none is stored there. Otherwise it
    ''' returns the stored provider, which after an output button click is the provider that button
    ''' installed.
    ''' </summary>
    Private ReadOnly Property PrintProvider() As PrintProvider
        Get
            If DashboardGrid.ParentDashboard.PrintProvider Is Nothing Then
                DashboardGrid.ParentDashboard.PrintProvider = New PrinterPrintProvider(DashboardGrid)
            End If
            Return DashboardGrid.ParentDashboard.PrintProvider
        End Get
    End Property

    Private ReadOnly Property DashboardGrid() As DashboardGrid
        Get
            Return _DashboardGrid
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds both lists from scratch, each with a single 200-pixel Name column. Each panel goes
    ''' into lstControls tagged with itself; LoadPrintOrder then moves the saved ones across, so the
    ''' panels must be listed first.
    ''' </summary>
    Private Sub PrintSetup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lstControls.Columns.Clear()
        lstPrint.Columns.Clear()
        lstControls.Items.Clear()
        lstPrint.Items.Clear()

        lstControls.Columns.Add("Name", 200, HorizontalAlignment.Left)
        lstPrint.Columns.Add("Name", 200, HorizontalAlignment.Left)

        Dim lst As ListViewItem
        Dim panel As BasePanel
        For Each panel In DashboardGrid.GetAllPanels()
            lst = lstControls.Items.Add(panel.Title)
            lst.Tag = panel
        Next

        ' Checking a radio here can fire its CheckedChanged handler, which writes the same value
        ' back into PrintOptions.
        Me.PrintSeparator = Me.PrintProvider.PrintOptions.ListItemSeparator
        If Me.PrintProvider.PrintOptions.IsLandscape = True Then
            optLandscape.Checked = True
        Else
            optPortrait.Checked = True
        End If

        'Load Report Title, cboGraphSize, footer text
        txtReportTitle.Text = Me.PrintProvider.PrintOptions.ReportTitle

        If txtReportTitle.Text = "" Then
        End If

        ' If this changes the selected index, cboGraphSize_SelectedIndexChanged stores the text
        ' back into PrintOptions.
        cboGraphSize.Text = Me.PrintProvider.PrintOptions.GraphSize

        txtFooterText.Text = Me.PrintProvider.PrintOptions.FooterText

        LoadPrintOrder()
        ttOpenPDF.SetToolTip(Me.chkOpenPDF, "If this is checked, then the file will automatically open after it is created.")
    End Sub

#End Region

#Region " PrintSetup Lauchers"


#End Region

#Region " PrintSetup Methods"

#End Region

#Region " PrintSetup Events"

    ''' <summary>
    ''' Appends each selected panel to the end of lstPrint.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles btnAdd.Click
        If lstControls.SelectedItems.Count > 0 Then
            Dim Item As Object
            For Each Item In lstControls.SelectedItems
                lstControls.Items.Remove(Item)
                lstPrint.Items.Add(Item)
            Next
        End If
        ' Runs even when nothing was selected, which simply rewrites the same order.
        SavePrintOrder()
    End Sub

    ''' <summary>
    ''' Page breaks are dropped outright because lstControls has no place for them; panels go back
    ''' to the end of lstControls.
    ''' </summary>
    Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles btnRemove.Click
        If lstPrint.SelectedItems.Count > 0 Then
            Dim Item As Object
            For Each Item In lstPrint.SelectedItems
                If CType(Item, ListViewItem).Text = "-PageBreak-" Then
                    lstPrint.Items.Remove(Item)
                Else
                    lstPrint.Items.Remove(Item)
                    lstControls.Items.Add(Item)
                End If
            Next
        End If
        SavePrintOrder()

    End Sub

    ''' <summary>
    ''' Acts only when exactly one item is selected. For example, an item at index 3 is removed and
    ''' reinserted at index 2, which swaps it with its upper neighbour. An item at index 0 stays
    ''' where it is.
    ''' </summary>
    Private Sub btnMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveUp.Click
        If lstPrint.SelectedItems.Count = 1 Then
            Dim CurIndex As Integer = lstPrint.SelectedItems(0).Index

            If CurIndex <> 0 Then
                Dim Item As Object = lstPrint.SelectedItems(0)
                lstPrint.Items.Remove(lstPrint.SelectedItems(0))
                lstPrint.Items.Insert(CurIndex - 1, Item)
            End If
        End If
        SavePrintOrder()
        ' Returns focus so the moved selection stays highlighted.
        lstPrint.Focus()
    End Sub

    ''' <summary>
    ''' Mirror of move up: an item at index 2 goes to index 3, and the last item stays put.
    ''' </summary>
    Private Sub btnMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveDown.Click
        If lstPrint.SelectedItems.Count = 1 Then
            Dim CurIndex As Integer = lstPrint.SelectedItems(0).Index

            If CurIndex <> lstPrint.Items.Count - 1 Then
                Dim Item As Object = lstPrint.SelectedItems(0)
                lstPrint.Items.Remove(lstPrint.SelectedItems(0))
                lstPrint.Items.Insert(CurIndex + 1, Item)
            End If
        End If
        SavePrintOrder()
        lstPrint.Focus()
    End Sub

    ''' <summary>
    ''' Clears the provider first so no entries are duplicated. It then adds each Tag in display
    ''' order: a BasePanel for a panel, or the "-PageBreak-" string for a break.
    ''' </summary>
    Private Sub SavePrintOrder()
        If DoNotSave = False Then
            PrintProvider.ClearPrintItems()

            Dim Item As ListViewItem
            For Each Item In lstPrint.Items
                PrintProvider.AddPrintItem(Item.Tag)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Treats each saved entry as a string. The page-break marker recreates a break item. Any other
    ''' non-empty value is matched against the IDs of panels still in lstControls. Entries that are
    ''' Nothing, empty or unmatched are skipped.
    ''' </summary>
    Private Sub LoadPrintOrder()
        Try
            For Each strName As String In PrintProvider.PrintItems
                If strName = "-PageBreak-" Then
                    Dim lst As ListViewItem = lstPrint.Items.Add("-PageBreak-")
                    lst.Tag = "-PageBreak-"
                ElseIf strName IsNot Nothing AndAlso strName <> "" Then
                    For Index As Integer = 0 To lstControls.Items.Count - 1
                        Dim lst As ListViewItem = lstControls.Items.Item(Index)
                        ' Stopping at the first match moves only one panel per ID and avoids
                        ' indexing into the list after it has shrunk.
                        If CType(lst.Tag, BasePanel).ID = strName Then
                            lstControls.Items.Remove(lst)
                            lstPrint.Items.Add(lst)
                            Exit For ' exit for, we've found the item
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
            ' Any exception is shown to the user, and the remaining saved entries are not
            ' restored.
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Handles btnOK. Because the PrintProvider property reads the dashboard, the cast below sees
    ''' the Excel provider that was just installed.
    ''' </summary>
    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles btnOK.Click
        If optExcel.Checked = False Then
            DashboardGrid.ParentDashboard.PrintProvider = New InfragisticsPrintProvider(DashboardGrid)
        Else
            DashboardGrid.ParentDashboard.PrintProvider = New ExcelPrintProvider(DashboardGrid)
            ' Totals at the bottom are turned on only for Excel output, and only when this custom
            ' option is set.
            If Globals.CheckCustomOption("Quamenix") Then
                CType(PrintProvider, ExcelPrintProvider).ShowTotalsAtBottom = True
            End If
        End If

        ' Items are refilled here directly rather than through SavePrintOrder, so DoNotSave has no
        ' effect on printing.
        PrintProvider.ClearPrintItems()

        Dim Item As ListViewItem
        For Each Item In lstPrint.Items
            PrintProvider.AddPrintItem(Item.Tag)
        Next

        PrintProvider.Print()
    End Sub

    ''' <summary>
    ''' Doubles as the PDF "Print" button. With PDF selected it installs the PDF provider and copies
    ''' the open-when-done choice; otherwise it installs the preview provider.
    ''' </summary>
    Private Sub btnPrintPreview_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles btnPrintPreview.Click
        If PrintPDF = True Then
            DashboardGrid.ParentDashboard.PrintProvider = New InfragisticsPDFPrintProvider(DashboardGrid)
            CType(PrintProvider, InfragisticsPDFPrintProvider).OpenWhenDone = chkOpenPDF.Checked
        Else
            DashboardGrid.ParentDashboard.PrintProvider = New InfragisticsPrintPreviewProvider(DashboardGrid)
        End If

        PrintProvider.ClearPrintItems()

        Dim Item As ListViewItem
        For Each Item In lstPrint.Items
            PrintProvider.AddPrintItem(Item.Tag)
        Next

        PrintProvider.Print()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub lstControls_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstControls.DoubleClick
        ' Double-clicking reuses the button logic; its arguments are not read.
        btnAdd_Click(Nothing, Nothing)
    End Sub

    Private Sub lstPrint_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstPrint.DoubleClick
        btnRemove_Click(Nothing, Nothing)
    End Sub

    Private Sub btnInsertPageBreak_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInsertPageBreak.Click
        ' Appends a break at the end. The marker string is also its Tag, so SavePrintOrder passes
        ' it through and LoadPrintOrder recognises it.
        Dim lst As ListViewItem = lstPrint.Items.Add("-PageBreak-")
        lst.Tag = "-PageBreak-"
        SavePrintOrder()
    End Sub

    ''' <summary>
    ''' These three handlers never test Checked, so they also run when their radio is unchecked.
    ''' </summary>
    Private Sub optPrinter_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        optPrinter.CheckedChanged
        Me.btnOK.Enabled = True
        Me.btnPrintPreview.Text = "Print Preview"
        Me.chkOpenPDF.Enabled = False
        Me.btnPrintPreview.Enabled = True
    End Sub

    Private Sub optPDF_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        optPDF.CheckedChanged
        Me.btnOK.Enabled = False
        ' In PDF mode, btnPrintPreview produces the file, so it is relabelled and OK is disabled.
        Me.btnPrintPreview.Text = "Print"
        Me.chkOpenPDF.Enabled = True
        Me.btnPrintPreview.Enabled = True
    End Sub

    Private Sub optExcel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        optExcel.CheckedChanged
        Me.btnOK.Enabled = True
        Me.btnPrintPreview.Text = "Print Preview"
        Me.chkOpenPDF.Enabled = False
        ' Excel output goes through OK only, because btnPrint_Click builds the Excel provider.
        Me.btnPrintPreview.Enabled = False
    End Sub

    ''' <summary>
    ''' The dialog opens on the current font, and only OK writes the new one back.
    ''' </summary>
    Private Sub btnTitleFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTitleFont.Click
        Using FontDialog As New System.Windows.Forms.FontDialog

            FontDialog.Font = Me.PrintProvider.PrintOptions.PrintFont
            If FontDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                Me.PrintProvider.PrintOptions.PrintFont = FontDialog.Font
            End If
        End Using
    End Sub

    Private Sub optPortrait_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optPortrait.CheckedChanged
        Me.PrintProvider.PrintOptions.IsLandscape = False
    End Sub

    Private Sub optLandscape_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optLandscape.CheckedChanged
        Me.PrintProvider.PrintOptions.IsLandscape = True
    End Sub

    ''' <summary>
    ''' One handler serves all three separator radios; PrintSeparator maps whichever is checked to
    ''' its string.
    ''' </summary>
    Private Sub optLineItemSeparators_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optLine.CheckedChanged, optNone.CheckedChanged, optShaded.CheckedChanged
        Me.PrintProvider.PrintOptions.ListItemSeparator = Me.PrintSeparator
    End Sub

    Private Sub txtReportTitle_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtReportTitle.TextChanged
        Me.PrintProvider.PrintOptions.ReportTitle = txtReportTitle.Text
    End Sub

#End Region

#Region " PrintSetup Properties"

    ''' <summary>
    ''' True only while the PDF option is checked.
    ''' </summary>
    Private ReadOnly Property PrintPDF() As Boolean
        Get
            If optPDF.Checked = True Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Reads the orientation radio rather than PrintOptions.
    ''' </summary>
    Private Function IsLandscape() As Boolean
        Return optLandscape.Checked
    End Function

    ''' <summary>
    ''' Get falls back to "Shaded" when no separator radio is checked. Set selects Shaded for an
    ''' empty value and leaves the radios unchanged for any unrecognised value.
    ''' </summary>
    Private Property PrintSeparator() As String
        Get
            If optLine.Checked = True Then
                Return "Line"
            ElseIf optShaded.Checked = True Then
                Return "Shaded"
            ElseIf optNone.Checked = True Then
                Return "None"
            Else
                Return "Shaded"
            End If
        End Get
        Set(ByVal Value As String)
            If Value = "" Then
                optShaded.Checked = True
                Exit Property
            End If
            If Value = "Line" Then
                optLine.Checked = True
            End If
            If Value = "Shaded" Then
                optShaded.Checked = True
            End If
            If Value = "None" Then
                optNone.Checked = True
            End If
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Stores the combo text, not the index, on each selection change.
    ''' </summary>
    Private Sub cboGraphSize_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboGraphSize.SelectedIndexChanged
        Me.PrintProvider.PrintOptions.GraphSize = cboGraphSize.Text
    End Sub

    ''' <summary>
    ''' Like the title, the footer is stored on every keystroke.
    ''' </summary>
    Private Sub txtFooterText_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFooterText.TextChanged
        Me.PrintProvider.PrintOptions.FooterText = txtFooterText.Text
    End Sub
End Class
