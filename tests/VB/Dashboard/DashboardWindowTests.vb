Imports System.IO
Imports System.Reflection
Imports WelvoVia
Imports Infragistics.Win.UltraWinExplorerBar

''' <summary>
''' The dashboard's own tasks in its window, with ACT! panels on the demo database.
''' </summary>
Public Class DashboardWindowTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own demo, window and dashboard because xUnit constructs the class once
    ''' per test; Demo supplies the Folder for output files and the Pad used as the database switch.
    ''' </summary>
    Private ReadOnly Demo As New DemoDashboard
    Private ReadOnly Window As New Form With {.Width = 900, .Height = 700}
    Private ReadOnly Dash As New Dashboard With {.Dock = DockStyle.Fill}
    ''' <summary>
    ''' OldSettings is Nothing when no global settings file existed, and holds the file's text
    ''' otherwise; Dispose uses that difference to either delete or restore the file.
    ''' </summary>
    Private ReadOnly OldSettings As String

    ''' <summary>The dashboard shown in a window: the activation wizard is closed unactivated, then
    ''' the test sets the edition by its own call.</summary>
    Public Sub New()
        Globals.Args.Clear()
        ' The settings file is removed before the window is shown, so the dashboard starts without
        ' settings saved by an earlier run.
        If File.Exists(Globals.GlobalSettingsPath) Then
            OldSettings = File.ReadAllText(Globals.GlobalSettingsPath)
            File.Delete(Globals.GlobalSettingsPath)
        End If
        Window.Controls.Add(Dash)
        ' The driver has to be in place before Show because the activation wizard appears once the
        ' window is shown; it cancels any Activate form, and WaitFor then polls until the
        ' cancelled activation leaves the edition at "None".
        Using d As New DialogDriver(Sub(f) If TypeOf f Is Activate Then f.DialogResult = DialogResult.Cancel)
            Window.Show()
            Assert.True(DialogDriver.WaitFor(Function() Globals.Edition = "None"))
        End Using
        ' This runs only after the wait has seen "None", so the edition the tests run under is the
        ' one set here and not the one left by the cancelled wizard.
        DemoDashboard.SetEdition("Manager")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The window is closed before the demo is disposed, and SavesFolder is reset so a saves
        ' path chosen by one test does not carry into the next.
        Window.Close()
        Demo.Dispose()
        Globals.SavesFolder = Nothing
        ' This puts the settings file back as it was before the test: its old text if it existed,
        ' otherwise it deletes whatever the test wrote.
        If OldSettings Is Nothing Then File.Delete(Globals.GlobalSettingsPath) Else File.WriteAllText(Globals.GlobalSettingsPath, OldSettings)
    End Sub

    ''' <summary>
    ''' The grid is looked up on each read rather than kept in a field; Single throws unless the
    ''' dashboard holds exactly one grid.
    ''' </summary>
    Private ReadOnly Property Grid() As DashboardGrid
        Get
            Return Dash.Controls.OfType(Of DashboardGrid).Single()
        End Get
    End Property

    ''' <summary>
    ''' Controls.Find with True searches every descendant; indexing with 0 throws when no control
    ''' has the name and takes the first match when several do.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(ByVal Parent As Control, ByVal Name As String) As T
        Return CType(Parent.Controls.Find(Name, True)(0), T)
    End Function

    ''' <summary>Raises a control's own Click (or DoubleClick, DragDrop...) as a user's action would.</summary>
    Private Shared Sub Raise(ByVal Target As Control, ByVal OnEvent As String, ByVal e As EventArgs)
        ' GetMethod reads Control's non-public On method by name, so the control's handlers fire
        ' as they would for a user's action, with no mouse position needed; a misspelt name makes
        ' GetMethod return Nothing and Invoke throw.
        GetType(Control).GetMethod(OnEvent, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Target, New Object() {e})
    End Sub

    ''' <summary>Answers the Panel Wizard: picks the component and the style, accepts the
    ''' component's preferences as they are, and finishes.</summary>
    Private Shared Function WizardAnswers(ByVal ComponentName As String, ByVal StyleType As String) As Action(Of Form)
        ' The returned handler receives each form the DialogDriver sees; its steps are posted with
        ' BeginInvoke so they run from the modal form's message loop after the form is up.
        Return Sub(f)
                   If TypeOf f Is PanelWizard Then
                       f.BeginInvoke(Sub()
                                         Dim Next1 As Button = Find(Of Button)(f, "btnNext")
                                         Dim Tabs As TabControl = Find(Of TabControl)(f, "TabControl")
                                         ' The wizard may open on its Welcome tab or already past
                                         ' it; an extra Next is pressed only in the first case, so
                                         ' both cases reach the component list.
                                         If Tabs.SelectedTab.Text = "Welcome" Then Next1.PerformClick()
                                         Dim List As UltraExplorerBar = Find(Of UltraExplorerBar)(f, "lstComponents")
                                         ' The items of every group are flattened into one
                                         ' sequence and the first with matching text becomes
                                         ' active; First throws if the component is not listed.
                                         List.ActiveItem = List.Groups.Cast(Of UltraExplorerBarGroup).SelectMany(Function(g) g.Items.Cast(Of UltraExplorerBarItem)).First(Function(i) i.Text = ComponentName)
                                         Next1.PerformClick()
                                         ' The display style is chosen by the radio button's
                                         ' caption, such as "List".
                                         Find(Of FlowLayoutPanel)(f, "pnlDisplayTypes").Controls.OfType(Of RadioButton).First(Function(r) r.Text = StyleType).Checked = True
                                         Next1.PerformClick()
                                         Find(Of Button)(f, "btnOK").PerformClick()
                                     End Sub)
                   ElseIf TypeOf f Is BaseDialog Then
                       ' The component's preferences dialog.
                       f.BeginInvoke(Sub() f.DialogResult = DialogResult.OK)
                   End If
               End Sub
    End Function

    ''' <summary>
    ''' Clicking the grid's add-strip picture appends a strip, so the new panel is cell 0 of the
    ''' last strip; an empty Messages means no message box was shown while the wizard ran.
    ''' </summary>
    Private Sub AddRow(ByVal ComponentName As String, ByVal StyleType As String)
        Using d As New DialogDriver(WizardAnswers(ComponentName, StyleType))
            Raise(Find(Of PictureBox)(Grid, "picAddStrip"), "OnClick", EventArgs.Empty)
            Assert.Empty(d.Messages)
        End Using
        Dim Added As BasePanel = Grid.CellPanel(Grid.NumStrips - 1, 0)
        ' Refreshing runs in the background, so this waits until it has ended and the display
        ' style exists and is visible before any test reads its rows.
        Assert.True(DialogDriver.WaitFor(Function() Not Added.Refreshing AndAlso Added.DisplayStyle IsNot Nothing AndAlso Added.DisplayStyle.Visible))
    End Sub

    <Fact>
    Public Sub TheLayoutIsBuiltThroughThePanelWizardAndEditedOnThePanels()
        ' The window's dashboard starts with a blank panel at (0,0), so the row AddRow adds is
        ' strip 1.
        AddRow("Company", "List")
        Dim Companies As BasePanel = Grid.CellPanel(1, 0)
        Assert.Equal("Company", Companies.Component.Name)
        ' The title joins the component's name and the style: "Company" and "List" give "Company
        ' List".
        Assert.Equal("Company List", Companies.Title)
        Assert.NotEmpty(DemoDashboard.Column(Companies.DisplayStyle, "Company"))
        ' Its title label holds a line of the title (Mono's Label draws no line that does not fit).
        Dim TitleLabel As Label = Find(Of Label)(Companies, "lblName")
        ' The measured height of one line of the title must lie between 1 and the label's height,
        ' so the label is tall enough to draw at least one line in its font.
        Assert.InRange(TitleLabel.CreateGraphics().MeasureString(TitleLabel.Text, TitleLabel.Font).Height, 1, TitleLabel.Height)

        ' Ctrl held while its title is dropped on the first (blank) panel's title puts a copy there
        ' (Mono's drops carry a KeyState of 0; Ctrl is held in Mono's keyboard state).
        Dim Blank As BasePanel = Grid.CellPanel(0, 0)
        ' Reflection reaches the static keyboard object of Mono's X11 back end; its
        ' key_state_table is indexed by key code, and writing &H80 at ControlKey marks Ctrl as
        ' held for code that reads the keyboard state.
        Dim Keyboard As Object = GetType(Form).Assembly.GetType("System.Windows.Forms.XplatUIX11").GetField("Keyboard", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing)
        Dim KeyStates As Byte() = CType(Keyboard.GetType.GetField("key_state_table", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Keyboard), Byte())
        KeyStates(Keys.ControlKey) = &H80
        ' Finally clears the Ctrl entry even if the drop throws, so later input in this or another
        ' test does not see Ctrl held.
        Try
            ' The DataObject carries the Companies panel itself, and the event asks for a Move, so
            ' the copy has to come from Ctrl in the keyboard table.
            Raise(Find(Of Label)(Blank, "lblName"), "OnDragDrop", New DragEventArgs(New DataObject(Companies), 0, 0, 0, DragDropEffects.All, DragDropEffects.Move))
        Finally
            KeyStates(Keys.ControlKey) = 0
        End Try
        Dim Copy As BasePanel = Grid.CellPanel(0, 0)
        ' A copy is a new panel with its own component, not the dragged panel moved or its
        ' component shared.
        Assert.NotSame(Blank, Copy)
        Assert.NotSame(Companies.Component, Copy.Component)
        Assert.Equal("Company", Copy.Component.Name)

        ' A plain drop swaps the two panels.
        Raise(Find(Of Label)(Copy, "lblName"), "OnDragDrop", New DragEventArgs(New DataObject(Companies), 0, 0, 0, DragDropEffects.All, DragDropEffects.Move))
        Assert.Same(Companies, Grid.CellPanel(0, 0))
        Assert.Same(Copy, Grid.CellPanel(1, 0))

        ' Double-click on the title renames the panel.
        Using d As New DialogDriver(Sub(f) If TypeOf f Is ChangePanelName Then f.BeginInvoke(Sub()
                                                                                                   ' The title and OK are set in a posted call, so they
                                                                                                   ' take effect once the rename dialog is running
                                                                                                   ' modally.
                                                                                                   CType(f, ChangePanelName).PanelTitle = "Customers"
                                                                                                   f.DialogResult = DialogResult.OK
                                                                                               End Sub))
            Raise(Find(Of Label)(Companies, "lblName"), "OnDoubleClick", EventArgs.Empty)
        End Using
        Assert.Equal("Customers", Companies.Title)

        ' Closing removes the panel and its emptied row; the last panel cannot be closed.
        Raise(Find(Of PictureBox)(Copy, "picClose"), "OnClick", EventArgs.Empty)
        ' Closing the copy at (1,0) leaves strip 1 empty, so the strip goes too and the count
        ' drops from 2 to 1.
        Assert.Equal(1, Grid.NumStrips)
        Raise(Find(Of PictureBox)(Companies, "picClose"), "OnClick", EventArgs.Empty)
        ' Companies is now the grid's only panel, so its close click must leave it in place.
        Assert.Same(Companies, Grid.CellPanel(0, 0))
    End Sub

    <Fact>
    Public Sub TheWizardRefusesToGoOnWithoutAComponent()
        ' Driver is declared before it is assigned so its Messages can still be read after the
        ' Using block has disposed it.
        Dim Driver As DialogDriver = Nothing
        Driver = New DialogDriver(Sub(f)
                                      If TypeOf f Is PanelWizard Then f.BeginInvoke(Sub()
                                                                                        Dim Next1 As Button = Find(Of Button)(f, "btnNext")
                                                                                        If Find(Of TabControl)(f, "TabControl").SelectedTab.Text = "Welcome" Then Next1.PerformClick()
                                                                                        ' The second Next is pressed with no component
                                                                                        ' chosen; the refusal message is recorded by the
                                                                                        ' driver, and the wizard is then cancelled.
                                                                                        Next1.PerformClick()
                                                                                        f.DialogResult = DialogResult.Cancel
                                                                                    End Sub)
                                  End Sub)
        Using Driver
            Raise(Find(Of PictureBox)(Grid, "picAddStrip"), "OnClick", EventArgs.Empty)
        End Using
        ' The refusal must be the only message, and the cancelled wizard leaves the row it added
        ' holding a BlankPanel.
        Assert.Equal({"You must select a component!"}, Driver.Messages)
        Assert.IsType(Of BlankPanel)(Grid.CellPanel(1, 0))
    End Sub

    <Fact>
    Public Sub PrintingWritesThePanelsRecordsToPdfAndExcel()
        AddRow("Company", "List")
        ' The company names are read from the panel's list before printing, so each one can then
        ' be looked for in both output files.
        Dim Companies As String() = DemoDashboard.Column(Grid.CellPanel(1, 0).DisplayStyle, "Company")

        ' The print setup keeps the chosen panels and page breaks in the dashboard's print options.
        Using d As New DialogDriver(Sub(f) If TypeOf f Is PrintSetup Then f.BeginInvoke(Sub()
                                                                                             Dim Panels As ListView = Find(Of ListView)(f, "lstControls")
                                                                                             ' Item 1 of the setup's panel list is taken to be
                                                                                             ' the added panel; Add and then Insert Page Break
                                                                                             ' append its ID and the marker to PrintItems in that
                                                                                             ' order.
                                                                                             Panels.Items(1).Selected = True
                                                                                             Raise(Find(Of Button)(f, "btnAdd"), "OnClick", EventArgs.Empty)
                                                                                             Raise(Find(Of Button)(f, "btnInsertPageBreak"), "OnClick", EventArgs.Empty)
                                                                                             f.Close()
                                                                                         End Sub))
            ' The toolbar's print button opens PrintSetup, which the driver fills and closes.
            CType(Dash.Controls.OfType(Of ToolStrip).First(Function(t) t.Name = "tlbMain").Items("btnPrint"), ToolStripButton).PerformClick()
        End Using
        Assert.Equal(New Object() {Grid.CellPanel(1, 0).ID, "-PageBreak-"}, Dash.PrintOptions.PrintItems.ToArray())

        Dim Folder As String = Path.Combine(Demo.Folder, "out")
        Directory.CreateDirectory(Folder)
        ' Each provider is made the dashboard's PrintProvider before its Print call, and each
        ' writes to the file named on it.
        Dim Pdf As New InfragisticsPDFPrintProvider(Grid)
        Pdf.PDFFilename = Path.Combine(Folder, "dash.pdf")
        Dash.PrintProvider = Pdf
        Pdf.Print()
        Dim Excel As New ExcelPrintProvider(Grid)
        Excel.Filename = Path.Combine(Folder, "dash.xls")
        Dash.PrintProvider = Excel
        Excel.Print()

        ' Code page 28591 maps each byte to one character, so company names stored in the file as
        ' plain bytes can be found with Contains.
        Dim PdfText As String = File.ReadAllText(Pdf.PDFFilename, Text.Encoding.GetEncoding(28591))
        Dim Workbook As String = File.ReadAllText(Path.Combine(Folder, "dash.xls"))
        For Each Company As String In Companies
            Assert.Contains(Company, PdfText)
            Assert.Contains(Company, Workbook)
        Next

        ' The printer's pages (drawn here for a preview) are scaled to its paper, upright and across;
        ' upright, the footer's page number is at the foot of the paper (Mono's preview draws every
        ' page upright).
        For Each Landscape As Boolean In {False, True}
            Dash.PrintOptions.IsLandscape = Landscape
            Dim Manager As New InfragisticsPrintManager
            ' The report is built from a Collection holding only the list panel, together with
            ' print options whose IsLandscape was set just above.
            Manager.GenerateReport(New Collection From {Grid.CellPanel(1, 0)}, Dash.PrintOptions)
            ' The PreviewPrintController draws pages into images instead of sending them to a
            ' printer; Single requires the report to come out as exactly one page.
            Dim Preview As New Printing.PreviewPrintController
            Manager.PrintDocument.PrintController = Preview
            Manager.PrintDocument.Print()
            Dim Page As Bitmap = CType(Preview.GetPreviewPageInfo().Single().Image, Bitmap)
            ' Inked(Top) scans a band one tenth of the page high starting at row Top and is true
            ' if any pixel's red value is below 128. For a page 1100 pixels high, Inked(880) scans
            ' rows 880 to 989.
            Dim Inked = Function(Top As Integer) Enumerable.Range(Top, Page.Height \ 10).Any(Function(y) Enumerable.Range(0, Page.Width).Any(Function(x) Page.GetPixel(x, y).R < 128))
            ' Ink in the top band is required in both orientations.
            Assert.True(Inked(0))
            If Not Landscape Then Assert.True(Inked(Page.Height * 8 \ 10))
        Next
    End Sub

    <Fact>
    Public Sub TheToolbarRefreshKeepsOneRowCountInTheListsHeader()
        AddRow("Company", "List")
        Dim Companies As BasePanel = Grid.CellPanel(1, 0)
        ' Refresh is pressed twice, and each refresh must finish before the next, so a count added
        ' on every refresh would show up in the header.
        For Each Time As Integer In {1, 2}
            CType(Dash.Controls.OfType(Of ToolStrip).First(Function(t) t.Name = "tlbMain").Items("btnRefresh"), ToolStripButton).PerformClick()
            Assert.True(DialogDriver.WaitFor(Function() Not Companies.Refreshing AndAlso Companies.DisplayStyle.Visible))
        Next
        ' TrimEnd drops trailing spaces, so only the single bracketed count is compared.
        Assert.Equal("(3)", Companies.RightHeaderText.TrimEnd())
    End Sub

    ''' <summary>A panel whose data fails on every try with a missing key.</summary>
    Private Class KeyErrorPanel
        Inherits BasePanel
        ''' <summary>
        ''' Tries counts the calls to RefreshData, so the test can see how many times the base class
        ''' tried again.
        ''' </summary>
        Public Tries As Integer
        Protected Overrides Sub RefreshData()
            Tries += 1
            Dim Owners As New Dictionary(Of String, String)
            ' Reading a key that was never added throws KeyNotFoundException, so every try fails
            ' the same way.
            Dim Owner As String = Owners("Owner")
        End Sub
    End Class

    <Fact>
    Public Sub APanelWhoseDataKeepsFailingOnAKeyIsTriedThreeTimesMoreThenEndsItsRefresh()
        Dim Panel As New KeyErrorPanel
        Window.Controls.Add(Panel)
        ' The refresh runs in the background, so the count is read only after Refreshing has gone
        ' false: one first try plus three more gives 4.
        Panel.BeginRefreshData(True)
        Assert.True(DialogDriver.WaitFor(Function() Not Panel.Refreshing))
        Assert.Equal(4, Panel.Tries)
    End Sub

    <Fact>
    Public Sub AScheduledRunWritesTheNamedDashboardAndExits()
        ' New asks whether to save the current dashboard, then starts the Panel Wizard on its one panel.
        Using d As New DialogDriver(WizardAnswers("Company", "List"))
            ' The save question is the only message recorded; the wizard handler then builds the
            ' one Company List panel at (0,0).
            CType(Dash.Controls.OfType(Of ToolStrip).First(Function(t) t.Name = "tlbMain").Items("btnNew"), ToolStripButton).PerformClick()
            Assert.Equal({"Do you want to save the current dashboard first?"}, d.Messages)
        End Using
        Assert.Equal(1, Grid.NumStrips)
        Assert.Equal("Company List", Grid.CellPanel(0, 0).Title)
        Dim Saved As String = Path.Combine(Demo.Folder, "Companies.xml")
        Dash.SaveDashboard(Saved)
        Window.Close()
        Dim Pdf As String = Path.Combine(Demo.Folder, "Companies.pdf")

        ' The switches give the database (/f), user (/u), password (/p), dashboard (/d) and output
        ' file (/o), the same mapping DriverTests checks against Globals.Args.
        Driver.Main(New String() {"/f" & Demo.Pad, "/uAdmin", "/padmin", "/d" & Saved, "/o" & Pdf})
        ' Driver.Main leaves its switches in Globals.Args, so they are cleared before any other
        ' dashboard can read them.
        Globals.Args.Clear()

        ' The run checks the activation itself, so its panels stay empty while it is locked.
        Assert.Equal("None", Globals.Edition)
        ' The PDF still holds the panel's title even though its data stays empty.
        Assert.Contains("Company List", File.ReadAllText(Pdf, Text.Encoding.GetEncoding(28591)))
    End Sub

    ''' <summary>Shows a second dashboard as the program starts one, and returns the messages it showed.</summary>
    Private Shared Function StartAnother(ByRef Started As Dashboard) As List(Of String)
        ' StartAnother shows a new form and dashboard as a program start would and cancels the
        ' activation wizard as the constructor does. The condition never becomes true, so WaitFor
        ' simply waits out its limit of 2 while start-up messages appear, and the messages are
        ' returned before the driver is disposed.
        Dim Other As New Form
        Started = New Dashboard With {.Dock = DockStyle.Fill}
        Other.Controls.Add(Started)
        Using d As New DialogDriver(Sub(f) If TypeOf f Is Activate Then f.DialogResult = DialogResult.Cancel)
            Other.Show()
            DialogDriver.WaitFor(Function() False, 2)
            Return d.Messages
        End Using
    End Function

    <Fact>
    Public Sub TheLastDashboardOpensAtStartAndAMissingNamedOneIsReported()
        AddRow("Company", "List")
        Dim Saved As String = Path.Combine(Demo.Folder, "Last.xml")
        Dash.SaveDashboard(Saved)

        Dim Started As Dashboard = Nothing
        ' A dashboard started with no startup dashboard set opens the last one saved: no messages,
        ' the saved path, and the added panel's title at (1,0).
        Assert.Empty(StartAnother(Started))
        Assert.Equal(Saved, Started.LastOpenedDash)
        Assert.Equal("Company List", Started.Controls.OfType(Of DashboardGrid).Single().CellPanel(1, 0).Title)
        Started.ParentForm.Close()

        Dim Missing As String = Path.Combine(Demo.Folder, "Gone.xml")
        ' StartupDash is written to the global settings pointing at a file that does not exist, so
        ' the next start reports that path in its message.
        Dash.StartupDash = Missing
        Dash.SaveGlobalSettings()
        Assert.Equal({"The startup dashboard " & Missing & " could not be found."}, StartAnother(Started))
        Started.ParentForm.Close()
    End Sub

    <Fact>
    Public Sub PreferencesAndColoursAreKept()
        Dim Toolbar As ToolStrip = Dash.Controls.OfType(Of ToolStrip).First(Function(t) t.Name = "tlbMain")
        Dim Saves As String = Path.Combine(Demo.Folder, "saves")
        Using d As New DialogDriver(Sub(f) If TypeOf f Is Preferences Then f.BeginInvoke(Sub()
                                                                                              Dim p As Preferences = CType(f, Preferences)
                                                                                              ' Disable-refresh is unchecked so that the interval
                                                                                              ' of 45 takes effect.
                                                                                              Find(Of CheckBox)(f, "chkDisableRefresh").Checked = False
                                                                                              Find(Of NumericUpDown)(f, "txtRefreshInterval").Value = 45
                                                                                              ' The saves path and startup dashboard are set
                                                                                              ' through the dialog's properties rather than its
                                                                                              ' controls.
                                                                                              p.DashSavesPath = Saves
                                                                                              p.StartupDash = "/tmp/Named.xml"
                                                                                              f.DialogResult = DialogResult.OK
                                                                                          End Sub))
            CType(Toolbar.Items("btnPreferences"), ToolStripButton).PerformClick()
        End Using
        Using d As New DialogDriver(Sub(f) If TypeOf f Is SelectDashColors Then f.BeginInvoke(Sub()
                                                                                                   CType(f, SelectDashColors).Color1 = Color.Navy
                                                                                                   CType(f, SelectDashColors).TextColor = Color.White
                                                                                                   f.DialogResult = DialogResult.OK
                                                                                               End Sub))
            CType(Toolbar.Items("btnColors"), ToolStripButton).PerformClick()
        End Using

        ' The interval and saves folder must reach the dashboard and Globals, and the colours the
        ' grid; the settings file read back must then hold the interval and startup path as
        ' attributes of its root element.
        Assert.Equal(45, Dash.RefreshInterval)
        Assert.Equal(Saves, Globals.SavesFolder)
        Assert.Equal(Color.Navy.ToArgb, Grid.Color1.ToArgb)
        Assert.Equal(Color.White.ToArgb, Grid.TextColor.ToArgb)
        Dim Settings As New Xml.XmlDocument
        Settings.Load(Globals.GlobalSettingsPath)
        Assert.Equal("45", Settings.DocumentElement.GetAttribute("RefreshInterval"))
        Assert.Equal("/tmp/Named.xml", Settings.DocumentElement.GetAttribute("StartupDash"))
    End Sub

End Class
