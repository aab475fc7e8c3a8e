' Hosts one dashboard cell. It has a header with a title, buttons and option text, a body that
' holds a swappable display style, and a footer with status text and a progress bar, all tied to a
' data component. Setting Component subscribes to its retrieve events and passes it to the display
' style; setting DisplayStyle closes the old style, docks the new one into pnlMain and redraws it.
' A refresh runs in two stages: BeginRefreshData runs the data overridables on a thread-pool
' thread through a delegate's BeginInvoke, then BeginRefreshDisplay marshals the display
' overridables back to the UI thread. The Refreshing flag spans both stages and raises
' BeginningRefresh and FinishedRefresh. Serialize and Deserialize handle Component and
' DisplayStyle elements and leave their content to overridable hooks.
Imports System.Xml

Public Class BasePanel

#Region " Constants & Enums "

#End Region

#Region " Private Base Instance Variables "

    ''' <summary>
    ''' Stays empty until SetID is called or ID is first read, and ID then fills it.
    ''' </summary>
    Private _ID As String
    Private _Title As String
    Private _DisplayStyle As BaseDisplayStyle
    Private _Component As IDataComponent

#End Region

#Region " Properties "

    Public ReadOnly Property ID() As String
        Get
            ' Reading ID with no value set creates a GUID and stores it, so every later read
            ' returns the same string. SetID("") clears it, and the next read then creates a new
            ' GUID.
            if _ID Is Nothing orelse _ID = "" then _ID = Guid.NewGuid.ToString
            Return _ID
        End Get
    End Property

    ''' <summary>
    ''' Friend, so only code in this assembly can restore a stored ID. The value is taken as given,
    ''' and a later read of ID replaces an empty one.
    ''' </summary>
    Friend Sub SetID(ByVal Value As String)
        _ID = Value
    End Sub

    Public Property Title() As String
        Get
            Return _Title
        End Get
        Set(ByVal Value As String)
            ' The label changes at once, but the header height is not recomputed here.
            ' ResizeHeader does that, and it runs on the control's Resize event.
            _Title = Value
            lblName.Text = Value
        End Set
    End Property

    Public Overridable Property DisplayStyle() As BaseDisplayStyle
        Get
            Return _DisplayStyle
        End Get
        Set(ByVal Value As BaseDisplayStyle)
            ' The values are compared by reference, so assigning the current instance again does
            ' nothing. Assigning Nothing closes the current style and clears the field but leaves
            ' pnlMain's controls as they are.
            If Not DisplayStyle Is Value Then
                If Not DisplayStyle Is Nothing Then
                    DisplayStyle.Close()
                    _DisplayStyle = Nothing
                End If
                If Not Value Is Nothing Then
                    _DisplayStyle = Value
                    _DisplayStyle.Dock = DockStyle.Fill
                    pnlMain.Controls.Clear()
                    pnlMain.Controls.Add(Value)
                    ' The new style gets the current component before the overridable
                    ' RefreshDisplay draws it. That call runs directly on the calling thread, not
                    ' through BeginRefreshDisplay.
                    DisplayStyle.Component = Component
                    RefreshDisplay()
                End If
            End If
        End Set
    End Property

    Public Overridable Property Component() As IDataComponent
        Get
            Return _Component
        End Get
        Set(ByVal Value As IDataComponent)
            ' Handlers are detached from the current component before the identity check below.
            If Not Component Is Nothing Then
                RemoveHandler Component.RetrieveDataBegin, AddressOf Component_RefreshDataBegin
                RemoveHandler Component.RetrieveDataComplete, AddressOf Component_RefreshDataComplete
            End If
            ' For a different component, store it, subscribe to its retrieve events, pass it to
            ' the display style, and set its ParentPanel to this panel.
            If Not Value Is Component Then
                _Component = Value
                If Not Component Is Nothing Then
                    AddHandler Component.RetrieveDataBegin, AddressOf Component_RefreshDataBegin
                    AddHandler Component.RetrieveDataComplete, AddressOf Component_RefreshDataComplete
                End If
                If Not DisplayStyle Is Nothing Then DisplayStyle.Component = Value
                If Not Component Is Nothing Then Component.ParentPanel = Me
            End If
        End Set
    End Property

    Protected Overridable Sub Component_RefreshDataBegin(ByVal sender As Object, ByVal e As EventArgs)
        ' StatusText marshals through Control.Invoke, so the component may raise these events on a
        ' worker thread. Empty text hides the footer (see mSetFooterText).
        StatusText = "Refreshing Data"
    End Sub

    Protected Overridable Sub Component_RefreshDataComplete(ByVal sender As Object, ByVal e As EventArgs)
        StatusText = ""
    End Sub

    ''' <summary>
    ''' Wraps the visibility of the preferences picture. Deserialize sets it from whether the
    ''' component has a properties form, and RemoveAllHeaderButtons clears it.
    ''' </summary>
    Public Property ComponentPreferencesButtonVisible() As Boolean
        Get
            Return picPreferences.Visible
        End Get
        Set(ByVal Value As Boolean)
            picPreferences.Visible = Value
        End Set
    End Property

    Public ReadOnly Property HostCell() As Panel
        <DebuggerStepThrough()> Get
            ' The parent's exact type must be Panel, so a parent derived from Panel gives Nothing.
            ' A panel with no parent throws here.
            If Me.Parent.GetType Is GetType(Panel) Then Return Me.Parent
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property HostStrip() As CellStrip
        <DebuggerStepThrough()> Get
            ' Takes the host cell's grandparent and converts it to CellStrip, so the cell must sit
            ' inside a control that sits inside a CellStrip, or the conversion throws.
            If Not HostCell Is Nothing Then Return HostCell.Parent.Parent
            Return Nothing
        End Get
    End Property

    Private _HostDashboard As DashboardGrid
    Public Property HostDashboard() As DashboardGrid
        <DebuggerStepThrough()> Get
            ' A dashboard set explicitly takes precedence. Otherwise it is found two levels above
            ' the strip. It is Nothing when neither applies.
            If _HostDashboard Is Nothing Then
                If Not HostStrip Is Nothing Then
                    Return HostStrip.Parent.Parent
                End If
            Else
                Return _HostDashboard
            End If
            Return Nothing
        End Get
        <DebuggerStepThrough()> Set(ByVal Value As DashboardGrid)
            ' Lets code attach a dashboard when the panel is not inside the grid's cell hierarchy.
            _HostDashboard = Value
        End Set
    End Property

    Public ReadOnly Property CellIndex() As Integer
        <DebuggerStepThrough()> Get
            ' Only the last character of the host cell's Name is converted to Integer. For
            ' example, "Cell3" gives 3, and "Cell12" gives 2, so only indexes 0 to 9 can be told
            ' apart. A name ending in a non-digit throws.
            Return HostCell.Name.Substring(HostCell.Name.Length - 1)
        End Get
    End Property
    Public ReadOnly Property StripIndex() As Integer
        <DebuggerStepThrough()> Get
            ' Uses the same last-character rule on the host strip's Name. It throws when there is
            ' no host strip.
            Return HostStrip.Name.Substring(HostStrip.Name.Length - 1)
        End Get
    End Property

    ''' <summary>
    ''' The metadata properties are Shared, so they are read from the type, not from an instance.
    ''' These are the base class values; AllowedToUse is False here.
    ''' </summary>
    Public Shared ReadOnly Property Description() As String
        Get
            Return ""
        End Get
    End Property

    Public Shared ReadOnly Property PanelName() As String
        Get
            Return "Base"
        End Get
    End Property

    Public Shared ReadOnly Property SecurityLevel() As String
        Get
            Return "Express"
        End Get
    End Property

    Public Shared ReadOnly Property DisplayGroup() As String
        Get
            Return ""
        End Get
    End Property

    Public Shared Function LoadCondition() As Boolean
        Return True
    End Function

    Public Shared ReadOnly Property AllowedToUse() As Boolean
        Get
            Return False
        End Get
    End Property

    Private _HeaderButtons As Dictionary(Of String, EventHandler)
    ''' <summary>
    ''' Created on first access. It maps each added button's name to its Click handler, so
    ''' RemoveHeaderButton(Name) can detach the same delegate.
    ''' </summary>
    Public ReadOnly Property HeaderButtons() As Dictionary(Of String, EventHandler)
        Get
            If _HeaderButtons Is Nothing Then _HeaderButtons = New Dictionary(Of String, EventHandler)
            Return _HeaderButtons
        End Get
    End Property

#End Region

#Region " Events "
    ''' <summary>
    ''' Both events are raised only by the Refreshing setter, and only when its value actually
    ''' changes.
    ''' </summary>
    Public Event BeginningRefresh As EventHandler
    Public Event FinishedRefresh As EventHandler
#End Region

#Region " Subs & Functions "

    ''' <summary>
    ''' Each helper popup is stored in a picture's Tag. picSelectPanel_MouseHover reads the Tag to
    ''' fill and show the shared popup.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        'add helper text
        Dim hop As New HelperPopup
        hop.Image = My.Resources.HelperPopupPanelWizardImage
        hop.Text = My.Resources.HelperPopupPanelWizard
        picSelectPanel.Tag = hop
        hop = New HelperPopup
        hop.Image = My.Resources.HelperPopupDataPropertiesImage
        hop.Text = My.Resources.HelperPopupDataProperties
        picPreferences.Tag = hop
    End Sub

    ''' <summary>
    ''' Writes only the child elements; the caller owns the enclosing element, which Deserialize
    ''' expects to be named Panel. In the base class the hooks write nothing, so the Component and
    ''' DisplayStyle elements come out empty.
    ''' </summary>
    Public Overridable Sub Serialize(ByRef xw As XmlWriter)
        Logging.WriteToLog("Serializing BasePanel", Logging.DiagnosticLevel.InfoLog)
        If Not Component Is Nothing Then
            Logging.WriteToLog("Serializing Component", Logging.DiagnosticLevel.InfoLog)
            xw.WriteStartElement("Component")
            SerializeComponent(xw)
            xw.WriteEndElement()
        Else
            Logging.WriteToLog("Component is Nothing.  Canot Serialize", Logging.DiagnosticLevel.WarningLog)
        End If
        If Not DisplayStyle Is Nothing Then
            Logging.WriteToLog("Serializing DisplayStyle", Logging.DiagnosticLevel.InfoLog)
            xw.WriteStartElement("DisplayStyle")
            SerializeDisplayStyle(xw)
            xw.WriteEndElement()
        Else
            Logging.WriteToLog("DisplayStyle is Nothing.  Cannot Serialize", Logging.DiagnosticLevel.WarningLog)
        End If
    End Sub

    Public Overridable Sub Deserialize(ByRef reader As XmlReader)
        ' Reads only when the reader is on a Panel start element; otherwise it returns without
        ' reading. The loop reads node by node until an end tag named Panel or Cell, or NodeType
        ' None at end of input. Element names other than the two below are read past without
        ' action.
        If reader.NodeType = XmlNodeType.Element AndAlso reader.LocalName = "Panel" Then
            Logging.WriteBeginDeserializationLoopToLog()
            Do
                reader.Read()
                Logging.WriteReaderToLog(reader)
                If reader.NodeType = XmlNodeType.Element Then
                    Select Case reader.LocalName
                        Case "DisplayStyle"
                            Logging.WriteBeginElementToLog(reader)
                            Try
                                ' The hook gets the reader on the DisplayStyle start element and
                                ' continues from wherever the hook leaves it. Any failure is
                                ' rethrown with the original as InnerException.
                                DeserializeDisplayStyle(reader)
                            Catch ex As Exception
                                Throw New Exception("Error BasePanel.Deserialize", ex)
                            End Try
                            Logging.WriteEndElementToLog(reader)
                        Case "Component"
                            Logging.WriteBeginElementToLog(reader)
                            Try
                                DeserializeComponent(reader)
                                ' The button is hidden only when a component exists and has no
                                ' properties form. With no component, the button is shown.
                                If Not Component Is Nothing AndAlso Component.PropertiesForm Is Nothing Then
                                    ComponentPreferencesButtonVisible = False
                                Else
                                    ComponentPreferencesButtonVisible = True
                                End If
                            Catch ex As Exception
                                Throw New Exception("Error BasePanel.Deserialize", ex)
                            End Try
                            Logging.WriteEndElementToLog(reader)
                    End Select
                End If
            Loop While Not ((reader.NodeType = XmlNodeType.EndElement AndAlso (reader.LocalName = "Panel" OrElse reader.LocalName = "Cell")) OrElse reader.NodeType = XmlNodeType.None)
            Logging.WriteEndDeserializationLoopToLog()
        End If
    End Sub

    ''' <summary>
    ''' The four serialization hooks are empty here; derived panels override them to write and read
    ''' their own content.
    ''' </summary>
    Protected Overridable Sub SerializeDisplayStyle(ByVal xw As XmlWriter)

    End Sub

    Protected Overridable Sub DeserializeDisplayStyle(ByVal reader As XmlReader)

    End Sub

    Protected Overridable Sub SerializeComponent(ByVal xw As XmlWriter)

    End Sub

    Protected Overridable Sub DeserializeComponent(ByVal reader As XmlReader)

    End Sub

    ''' <summary>
    ''' Prints the title centred across the margin width at pa.PrintPosition and moves PrintPosition
    ''' down by the title's height. It then lets the component print and returns the display style's
    ''' Print result. When a display style is set, a component must be set too.
    ''' </summary>
    Public Overridable Function BeginPrint(ByVal e As Printing.PrintPageEventArgs, ByVal pa As PrintProvider.PrintEventArgs) As Boolean

        If Not DisplayStyle Is Nothing Then
            Dim sf As New StringFormat
            sf.Alignment = StringAlignment.Center
            pa.Graphics.DrawString(Title, pa.PrintOptions.PrintFont, Brushes.Black, New RectangleF(e.MarginBounds.Left, pa.PrintPosition, e.MarginBounds.Width, pa.Graphics.MeasureString(Title, pa.PrintOptions.PrintFont).Height), sf)
            pa.PrintPosition += pa.Graphics.MeasureString(Title, pa.PrintOptions.PrintFont).Height
            Component.Print(e, pa)
            Return DisplayStyle.Print(e, pa)
        Else
            'no display style
        End If

    End Function

    ''' <summary>
    ''' Adds a header button with no helper popup.
    ''' </summary>
    Public Sub AddButtonToHeader(ByVal Name As String, ByVal ToolTip As String, ByVal Image As Bitmap, ByVal Handler As EventHandler)
        AddButtonToHeader(Name, ToolTip, Image, Handler, Nothing, "")
    End Sub

    ''' <summary>
    ''' The new 19-pixel picture is docked left. Bringing lblName and then the picture to the front
    ''' makes the picture the front-most header control with the label just behind it, and docking
    ''' order follows that z-order. Reusing a Name makes HeaderButtons.Add throw after the picture
    ''' is already added and wired.
    ''' </summary>
    Public Sub AddButtonToHeader(ByVal Name As String, ByVal ToolTip As String, ByVal Image As Bitmap, ByVal Handler As EventHandler, ByVal HelperImage As Image, ByVal HelperText As String)
        Dim pic As New PictureBox
        pic.Name = Name
        pic.Image = Image
        pic.Dock = DockStyle.Left
        pic.Width = 19
        pnlHeader.Controls.Add(pic)
        lblName.BringToFront()
        pic.BringToFront()

        ' A popup is attached only when an image and non-empty text are both given.
        If HelperImage IsNot Nothing AndAlso HelperText.Length > 0 Then
            Dim hop As New HelperPopup
            hop.Image = HelperImage
            hop.Text = HelperText
            pic.Tag = hop
        End If
        ' The shared hover and leave handlers read the Tag, so a picture without a popup shows
        ' nothing on hover.
        AddHandler pic.MouseHover, AddressOf picSelectPanel_MouseHover
        AddHandler pic.MouseLeave, AddressOf toolbarButtons_MouseLeave
        AddHandler pic.Click, Handler
        Me.ToolTip.SetToolTip(pic, ToolTip)

        HeaderButtons.Add(Name, Handler)
    End Sub

    Public Sub RemoveHeaderButton(ByVal Name As String, ByVal Handler As EventHandler)
        ' Searches only direct children of pnlHeader, by name. The Click handler can be detached
        ' only if it is the delegate that was added, and the dictionary entry is removed either
        ' way.
        Dim c() As Control = pnlHeader.Controls.Find(Name, False)
        If c.Length > 0 Then
            For Each ctl As Control In c
                pnlHeader.Controls.Remove(ctl)
                RemoveHandler ctl.MouseHover, AddressOf picSelectPanel_MouseHover
                RemoveHandler ctl.MouseLeave, AddressOf toolbarButtons_MouseLeave
                RemoveHandler ctl.Click, Handler
            Next
        End If
        If HeaderButtons.ContainsKey(Name) Then HeaderButtons.Remove(Name)
    End Sub

    Public Sub RemoveHeaderButton(ByVal Name As String)
        ' Uses the stored handler for the name and ignores names that were never added.
        If HeaderButtons.ContainsKey(Name) Then
            RemoveHeaderButton(Name, HeaderButtons(Name))
        End If
    End Sub

    Public Sub RemoveAllHeaderButtons()
        ' The keys are copied first because RemoveHeaderButton removes entries, and changing the
        ' dictionary while enumerating Keys would throw InvalidOperationException. Buttons from
        ' the designer are not in the dictionary and stay in place.
        Dim names As New ArrayList
        For Each str As String In HeaderButtons.Keys
            names.Add(str)
        Next
        Dim nme As String
        For Each nme In names
            RemoveHeaderButton(nme, HeaderButtons(nme))
        Next
        ComponentPreferencesButtonVisible = False
    End Sub

    Private Sub picSelectPanel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picSelectPanel.Click
        ' The old component and display style are captured before the wizard edits the panel.
        Dim oldcomponent As IDataComponent = Component
        Dim oldDisplayStyle As IDisplayType = DisplayStyle
        Dim NewPanel As New PanelWizard
        NewPanel.Panel = Me
        If NewPanel.ShowDialog(ParentForm) = Windows.Forms.DialogResult.OK Then
            If Not NewPanel.Panel Is Nothing Then
                ' When the wizard returns a panel of another type, that panel takes this cell's
                ' place in the host strip and starts its own full refresh, and this panel is
                ' disposed.
                If Not Me.GetType Is NewPanel.Panel.GetType Then
                    HostStrip(CellIndex) = NewPanel.Panel
                    NewPanel.Panel.BeginRefreshData(True)
                    Me.Dispose()
                Else
                    If oldcomponent IsNot NewPanel.Panel.Component OrElse oldDisplayStyle IsNot NewPanel.Panel.DisplayStyle Then

                    End If
                End If
                BeginRefreshData(True)
            End If
        End If
    End Sub

    Private Sub picPreferences_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picPreferences.Click
        ' The component's properties form is shown modally; OK triggers a data refresh followed by
        ' a display refresh.
        If Not Component Is Nothing Then
            Dim frm As Form = Component.PropertiesForm
            If Not frm Is Nothing Then
                If frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then BeginRefreshData(True)
            End If
        End If
    End Sub

    Private Sub picClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picClose.Click
        ' Removal is by the strip and cell indexes taken from the host names' last digits.
        HostDashboard.RemoveCell(StripIndex, CellIndex)
    End Sub

    ''' <summary>This happens on a thread, starts the Refresh Data procedure, and fires off the Display refresh if desired</summary>
    ''' <param name="RefreshDisplay"></param>
    ''' <remarks></remarks>
    Public Sub BeginRefreshData(ByVal RefreshDisplay As Boolean)
        If Globals.Edition = "None" Then
            'If a user goes over their edition every so often it may try to refresh without permission to refresh data
            'This will keep them from being able to refresh data
            Logging.WriteToLog("Refresh was scheduled, but edition does not allow refreshing data", Logging.DiagnosticLevel.WarningLog)
            Return
        End If
        ' Tooltips are set again on each refresh that gets past the edition check.
        ToolTip.SetToolTip(picSelectPanel, "Opens the Panel Wizard.")
        ToolTip.SetToolTip(picPreferences, "Choose how your data is filtered.")
        ' A call made while either stage is still running is dropped, not queued, and its
        ' RefreshDisplay argument is lost. KeyRetries starts at zero for each new refresh.
        If Not Refreshing Then
            Refreshing = True
            KeyRetries = 0
            DoRefreshDisplay = RefreshDisplay
            ' The display is hidden only when it will be redrawn; the Finally in
            ' RefreshDisplayThread shows it again.
            If Not DisplayStyle Is Nothing AndAlso RefreshDisplay Then DisplayStyle.Visible = False
            ' Runs StartRefreshData on a thread-pool thread and returns at once.
            ' RefreshDataComplete runs on that same worker thread when StartRefreshData ends.
            RefreshDataThread.BeginInvoke(AddressOf RefreshDataComplete, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' The data hooks run in this order on the worker thread. The log indent added here is removed
    ''' in RefreshDataComplete.
    ''' </summary>
    Private Sub StartRefreshData()
        Try
            Logging.WriteToLog("Refreshing Data on " & Title, Logging.DiagnosticLevel.InfoLog)
            Logging.IncreaseLogIndent()
            PreRefreshData()
            RefreshData()
            PostRefreshData()
        Catch ex As Exception
            ' An error whose message, or any inner exception's message, contains "KEY" in any case
            ' is retried, up to MaxKeyRetries times in one refresh; after that it ends the refresh
            ' as other errors do. Rnd() is in [0, 1), so the wait is 500 ms to under 2500 ms.
            If UCase(ex.Message).IndexOf("KEY") <> -1 AndAlso KeyRetries < MaxKeyRetries Then
                KeyRetries += 1
                System.Threading.Thread.Sleep(Rnd() * 2000 + 500)
                StartRefreshData()
            Else
                ' Once the chain is exhausted, ex is the innermost exception, and that is what
                ' HandleError and the log receive. Because the exception is not rethrown,
                ' RefreshDataComplete still runs and redraws the display when a display refresh
                ' was requested.
                Do Until ex.InnerException Is Nothing
                    ex = ex.InnerException
                    If UCase(ex.Message).IndexOf("KEY") <> -1 AndAlso KeyRetries < MaxKeyRetries Then
                        KeyRetries += 1
                        System.Threading.Thread.Sleep(Rnd() * 2000 + 500)
                        StartRefreshData()
                        Return
                    End If
                Loop

                Refreshing = False
                ErrorController.HandleError(ex)
                Logging.WriteToLog("Finished Refreshing Data on " & Title & " due to an error.  " & ex.ToString, Logging.DiagnosticLevel.ErrorLog)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Allows up to three retries per refresh, so the data hooks run at most four times.
    ''' </summary>
    Private Const MaxKeyRetries As Integer = 3
    Private KeyRetries As Integer

    ''' <summary>
    ''' Delegate.BeginInvoke on this instance is what moves StartRefreshData onto a thread-pool
    ''' thread.
    ''' </summary>
    Private RefreshDataThread As New RefreshDataDelegate(AddressOf StartRefreshData)
    Private Delegate Sub RefreshDataDelegate()

    Private Sub RefreshDataComplete(ByVal ar As IAsyncResult)
        ' EndInvoke completes the asynchronous call started in BeginRefreshData.
        RefreshDataThread.EndInvoke(ar)
        Logging.DecreaseLogIndent()
        Logging.WriteToLog("Finished Refreshing Data on " & Title, Logging.DiagnosticLevel.InfoLog)
        ' When no redraw is wanted, the refresh ends here. Otherwise Refreshing stays True until
        ' RefreshDisplayThread finishes.
        If DoRefreshDisplay Then
            BeginRefreshDisplay()
        Else
            Refreshing = False
        End If
    End Sub

    ''' <summary>
    ''' Can also be called alone. It then raises BeginningRefresh through Refreshing; called from
    ''' RefreshDataComplete, Refreshing is already True and the setter does nothing.
    ''' </summary>
    Public Sub BeginRefreshDisplay()
        Logging.WriteToLog("Refreshing Display on " & Title, Logging.DiagnosticLevel.InfoLog)
        Logging.IncreaseLogIndent()
        ' The panel's handle must exist for Control.BeginInvoke. Before creation or after
        ' disposal, no redraw is queued and the refresh ends here.
        If Me.Created AndAlso Not Me.IsDisposed Then
            Refreshing = True
            Dim refreshHandler As New UIHandler(AddressOf RefreshDisplayThread)
            ' Control.BeginInvoke queues the redraw on the UI thread and returns immediately.
            BeginInvoke(refreshHandler)
        Else
            Refreshing = False
        End If
    End Sub

    Private Delegate Sub UIHandler()
    ''' <summary>
    ''' Runs on the UI thread, with layout suspended around the display hooks. The Finally shows the
    ''' display hidden by BeginRefreshData again and ends the refresh, whether the hooks succeed or
    ''' fail.
    ''' </summary>
    Private Sub RefreshDisplayThread()
        Try
            SuspendLayout()
            PreRefreshDisplay()
            RefreshDisplay()
            PostRefreshDisplay()
            ResumeLayout()
        Catch ex As Exception
            ErrorController.HandleError(ex)
        Finally
            If Not DisplayStyle Is Nothing Then DisplayStyle.Visible = True
            Logging.DecreaseLogIndent()
            Logging.WriteToLog("Finished Refreshing Display on " & Title, Logging.DiagnosticLevel.InfoLog)
            Refreshing = False
        End Try
    End Sub

    Private _Refreshing As Boolean
    Private DoRefreshDisplay As Boolean
    ''' <summary>
    ''' Raises its events on whichever thread sets it: the worker thread for a data-only refresh, or
    ''' the UI thread after a redraw.
    ''' </summary>
    Public Property Refreshing() As Boolean
        Get
            Return _Refreshing
        End Get
        Set(ByVal Value As Boolean)
            ' Acts only on a real change, so each BeginningRefresh pairs with one FinishedRefresh
            ' and one log indent pair. The field is set after the event, so handlers still read
            ' the old value. Each finish forces a garbage collection.
            If _Refreshing <> Value Then
                If Value Then
                    Logging.WriteToLog("Beginning Refresh on " & Title, Logging.DiagnosticLevel.InfoLog)
                    Logging.IncreaseLogIndent()
                    RaiseEvent BeginningRefresh(Me, New EventArgs)
                Else
                    RaiseEvent FinishedRefresh(Me, New EventArgs)
                    Logging.DecreaseLogIndent()
                    Logging.WriteToLog("Finished Refresh on " & Title, Logging.DiagnosticLevel.InfoLog)
                    GC.Collect()
                End If
                _Refreshing = Value
            End If
        End Set
    End Property

#Region " Overridables "

    ''' <summary>
    ''' These hooks are empty in the base class. The display hooks run on the UI thread; the three
    ''' data hooks run on the worker thread, where controls should be updated through the
    ''' Invoke-based setters below.
    ''' </summary>
    Protected Overridable Sub PreRefreshDisplay()

    End Sub

    Protected Overridable Sub RefreshDisplay()

    End Sub

    Public Overridable Sub PostRefreshDisplay()

    End Sub

    Protected Overridable Sub PreRefreshData()

    End Sub

    Protected Overridable Sub RefreshData()

    End Sub

    Protected Overridable Sub PostRefreshData()

    End Sub

    ''' <summary>Must be overwriten to properly work</summary>
    ''' <param name="e">PrintEventArgs</param>
    ''' <param name="g">Graphics</param>
    ''' <param name="PrintPosition">The current vertical position to print</param>
    ''' <returns>Whether or not another page should be printed</returns>
    ''' <remarks></remarks>
    Public Overridable Function Print(ByRef e As Printing.PrintPageEventArgs, ByRef g As Graphics, ByRef PrintPosition As Integer) As Boolean

    End Function

    ''' <summary>
    ''' An empty hook that derived panels can override.
    ''' </summary>
    Public Overridable Sub Close()

    End Sub

#End Region

#Region " Header Manipulation "

    ''' <summary>
    ''' The getter and setter go through Control.Invoke so they can be called from any thread.
    ''' Before the handle is created the getter returns "" and the setter does nothing; any
    ''' exception is discarded, and the getter then returns "".
    ''' </summary>
    Public Overridable Property OptionsText() As String
        Get
            Try
                If Me.Created AndAlso Not GetOptionsText Is Nothing Then
                    Return Me.Invoke(GetOptionsText)
                End If
            Catch
            End Try
            Return ""
        End Get
        Set(ByVal Value As String)
            Try
                If Me.Created AndAlso Not SetOptionsText Is Nothing Then
                    Me.Invoke(SetOptionsText, Value)
                End If
            Catch
            End Try
        End Set
    End Property
    Private Sub mSetOptionsText(ByVal Text As String)
        lblOptionsText1.Text = Text
    End Sub
    Private Function mGetOptionsText() As String
        Return lblOptionsText1.Text
    End Function
    Private Delegate Sub dSetOptionsText(ByVal Text As String)
    ''' <summary>
    ''' The delegate fields are set during construction, so their Nothing checks pass once the panel
    ''' exists.
    ''' </summary>
    Private SetOptionsText As New dSetOptionsText(AddressOf mSetOptionsText)
    Private Delegate Function dGetOptionsText() As String
    Private GetOptionsText As New dGetOptionsText(AddressOf mGetOptionsText)
    ''' <summary>
    ''' Uses the same Invoke pattern as OptionsText, but for the footer label.
    ''' </summary>
    Public Property StatusText() As String
        Get
            Try
                If Me.Created AndAlso Not GetFooterText Is Nothing Then
                    Return Me.Invoke(GetFooterText)
                End If
            Catch
            End Try
            Return ""
        End Get
        Set(ByVal Value As String)
            Try
                If Me.Created AndAlso Not SetFooterText Is Nothing Then
                    Me.Invoke(SetFooterText, Value)
                End If
            Catch
            End Try
        End Set
    End Property
    Private Sub mSetFooterText(ByVal Text As String)
        lblFooterText.Text = Text
        ' Empty text hides the footer. DoEvents lets the footer repaint while the UI thread is
        ' busy.
        If Text = "" Then pnlFooter.Visible = False Else pnlFooter.Visible = True
        Application.DoEvents()
    End Sub
    Private Function mGetFooterText() As String
        Return lblFooterText.Text
    End Function
    Private Delegate Sub dSetFooterText(ByVal Text As String)
    Private SetFooterText As New dSetFooterText(AddressOf mSetFooterText)
    Private Delegate Function dGetFooterText() As String
    Private GetFooterText As New dGetFooterText(AddressOf mGetFooterText)
    ''' <summary>
    ''' Uses the same Invoke pattern for the label on the right of the header.
    ''' </summary>
    Public Property RightHeaderText() As String
        Get
            Try
                If Me.Created AndAlso Not GetRightHeaderText Is Nothing Then
                    Return Me.Invoke(GetRightHeaderText)
                End If
            Catch
            End Try
            Return ""
        End Get
        Set(ByVal Value As String)
            Try
                If Me.Created AndAlso Not SetRightHeaderText Is Nothing Then
                    Me.Invoke(SetRightHeaderText, Value)
                End If
            Catch
            End Try
        End Set
    End Property
    Private Sub mSetRightHeaderText(ByVal Text As String)
        lblRightHeaderText.Text = Text
        Application.DoEvents()
    End Sub
    Private Function mGetRightHeaderText() As String
        Return lblRightHeaderText.Text
    End Function
    Private Delegate Sub dSetRightHeaderText(ByVal Text As String)
    Private SetRightHeaderText As New dSetRightHeaderText(AddressOf mSetRightHeaderText)
    Private Delegate Function dGetRightHeaderText() As String
    Private GetRightHeaderText As New dGetRightHeaderText(AddressOf mGetRightHeaderText)

    ''' <summary>
    ''' A value outside pbLoading's Minimum to Maximum range makes ProgressBar throw
    ''' ArgumentOutOfRangeException, which is discarded here.
    ''' </summary>
    Public Sub SetProgressBarValue(ByVal Value As Integer)
        Try
            If Me.Created AndAlso Not UpdateProgressBar Is Nothing Then
                Me.Invoke(UpdateProgressBar, Value)
            End If
        Catch
        End Try
    End Sub
    Private Sub mUpdateProgressBar(ByVal Value As Integer)
        pbLoading.Value = Value
    End Sub
    Private Delegate Sub dUpdateProgressBar(ByVal Value As Integer)
    Private UpdateProgressBar As New dUpdateProgressBar(AddressOf mUpdateProgressBar)

    Public Sub ShowProgressBar(ByVal Show As Boolean)
        Try
            If Me.Created AndAlso Not ddShowProgressBar Is Nothing Then
                Me.Invoke(ddShowProgressBar, Show)
            End If
        Catch
        End Try
    End Sub
    Private Sub mShowProgressBar(ByVal Show As Boolean)
        ' The footer stays visible while status text is shown, even when the bar is hidden. With
        ' no status text, footer visibility follows Show.
        If lblFooterText.Text = "" Then pnlFooter.Visible = Show Else pnlFooter.Visible = True
        pbLoading.Visible = Show
        Application.DoEvents()
    End Sub
    Private Delegate Sub dShowProgressBar(ByVal Show As Boolean)
    Private ddShowProgressBar As New dShowProgressBar(AddressOf mShowProgressBar)

    ''' <summary>
    ''' Sets the bar's Maximum through Invoke. The delegate field is Protected, so derived panels
    ''' can invoke it themselves.
    ''' </summary>
    Public Sub SetProgressBarMax(ByVal Value As Integer)
        Try
            If Me.Created AndAlso Not MaxProgressBar Is Nothing Then
                Me.Invoke(MaxProgressBar, Value)
            End If
        Catch
        End Try
    End Sub
    <DebuggerStepThrough()> Private Sub mMaxProgressBar(ByVal Max As Integer)
        pbLoading.Maximum = Max
    End Sub
    Protected Delegate Sub dMaxProgressBar(ByVal Max As Integer)
    Protected MaxProgressBar As New dMaxProgressBar(AddressOf mMaxProgressBar)

    <DebuggerStepThrough()> Private Sub pnlHeader_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlHeader.Paint
        ' The Painting flag stops re-entry while this handler runs. Any exception, such as a
        ' missing host dashboard, is discarded and leaves the header as it was.
        If Not Painting Then
            Painting = True
            Try
                MyBase.OnPaint(e)

                Dim Color1 As Color = HostDashboard.Color1
                Dim Color2 As Color = HostDashboard.Color2
                Dim txtColor As Color = HostDashboard.TextColor

                lblName.ForeColor = txtColor
                lblOptionsText1.ForeColor = txtColor
                ' Colours are compared by ARGB value; equal colours give a plain background.
                If Color1.ToArgb = Color2.ToArgb Then
                    pnlHeader.BackColor = Color1
                Else
                    ' LinearGradientBrush throws on an empty rectangle, so a zero-size header is
                    ' skipped. An angle of 90 degrees runs the gradient from Color1 at the top to
                    ' Color2 at the bottom.
                    If pnlHeader.Width > 0 AndAlso pnlHeader.Height > 0 Then
                        Dim r As New Rectangle(0, 0, pnlHeader.Width, pnlHeader.Height)
                        Dim lgbrush As New Drawing2D.LinearGradientBrush(r, Color1, Color2, 90.0F)
                        e.Graphics.FillRectangle(lgbrush, r)
                        lgbrush.Dispose()
                    End If
                End If
            Catch ex As Exception

            Finally
                Painting = False
            End Try
        End If
    End Sub
    Private Painting As Boolean
#End Region

#End Region

#Region " Header helper text "
    ''' <summary>
    ''' Holds the image and text kept in a header button's Tag.
    ''' </summary>
    Private Class HelperPopup
        Public Image As Image
        Public Text As String
    End Class
    ''' <summary>
    ''' One popup window is shared by all header buttons of this panel.
    ''' </summary>
    Private popup As New ToolbarHelperPopup

#End Region

#Region " Events "

    <DebuggerStepThrough()> Private Sub BaseControl_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        ResizeHeader()
    End Sub

    ''' <summary>
    ''' With a title, the header fits up to three wrapped lines. For example, a line height of 15, a
    ''' title width of 400 and a label width of 150 give 400 \ 150 = 2, so 3 lines and 45; longer
    ''' titles are capped at 45. If the label has no width, the header becomes one line tall. If
    ''' only its height is zero, nothing changes. With no title, the height is fixed at 24.
    ''' </summary>
    <DebuggerStepThrough()> Sub ResizeHeader()
        Dim g As Graphics = Me.CreateGraphics()
        If Not Title = "" Then
            If lblName.Width > 0 And lblName.Height > 0 Then
                Dim height, lineHeight, width As Single
                lineHeight = g.MeasureString(Title, lblName.Font).Height
                height = lineHeight * (1 + g.MeasureString(Title, lblName.Font).Width \ lblName.Width)
                If height > lineHeight * 3 Then height = lineHeight * 3
                ' The title label shares the header with the line and the options strip docked
                ' under it, so their height is added: Mono's Label draws no line that does not fit.
                height += pnlLine.Height + pnlOptionsText.Height
                If CInt(height) <> pnlHeader.Height Then pnlHeader.Height = CInt(height)
            Else
                If lblName.Width <= 0 Then
                    width = g.MeasureString(Title, lblName.Font).Height
                    pnlHeader.Height = CInt(width)
                End If
            End If
        Else
            pnlHeader.Height = 24
        End If
    End Sub

    Private Sub lblName_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblName.DoubleClick
        ' The rename dialog starts with the current title; OK assigns it through Title, which also
        ' updates the label.
        Dim rename As New ChangePanelName
        rename.PanelTitle = Title
        If rename.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Title = rename.PanelTitle
        End If
    End Sub

    <DebuggerStepThrough()> Private Sub lblName_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblName.MouseMove
        If e.Button = MouseButtons.Left Then
            ' Moving with the left button held starts dragging this panel; DoDragDrop does not
            ' return until the drag ends.
            lblName.DoDragDrop(Me, DragDropEffects.Move)
        Else
            Cursor = Cursors.Hand
        End If
    End Sub

    <DebuggerStepThrough()> Private Sub lblName_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblName.MouseLeave
        Cursor = Cursors.Default
    End Sub

    Private Sub lblName_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lblName.DragEnter
        Try
            ' Move is offered only when the first data format yields a BasePanel other than this
            ' one. Any other data fails the cast, the error is discarded, and Effect stays None.
            Dim p As BasePanel = CType(e.Data.GetData(e.Data.GetFormats(False)(0)), BasePanel)
            If Not p Is Me Then e.Effect = DragDropEffects.Move
        Catch
        End Try
    End Sub

    Private Sub lblName_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lblName.DragDrop
        Dim p As BasePanel = CType(e.Data.GetData(e.Data.GetFormats(False)(0)), BasePanel)
        Dim dash As DashboardGrid = HostDashboard
        Dim panelIndex, panelCell As Integer
        ' Both positions are read before anything moves, because StripIndex and CellIndex come
        ' from the current parents' names.
        panelIndex = p.StripIndex
        panelCell = p.CellIndex
        Dim thisPanelIndex As Integer = StripIndex
        Dim thisPanelCell As Integer = CellIndex
        ' KeyState bit 8 is the Ctrl key (Mono hands every drop a KeyState of 0, so the keyboard's
        ' Ctrl is read too). A Ctrl-drop puts a copy of the dragged panel into this cell, with
        ' cloned component and display style, and leaves the original where it was. A plain drop
        ' swaps the two panels.
        If (e.KeyState And 8) = 8 OrElse (Control.ModifierKeys And Keys.Control) = Keys.Control Then
            ' The dragged panel's type must have a parameterless constructor, and its component
            ' and display style must both be set.
            Dim NewPanel As BasePanel = Activator.CreateInstance(p.GetType)
            NewPanel.Component = p.Component.Clone
            NewPanel.DisplayStyle = p.DisplayStyle.Clone
            NewPanel.DisplayStyle.Component = NewPanel.Component
            dash.CellPanel(thisPanelIndex, thisPanelCell) = NewPanel
            NewPanel.BeginRefreshData(True)
        Else
            ' Both panels leave their cells before each is placed in the other's cell.
            Dim p1 As Control = dash.RemovePanel(thisPanelIndex, thisPanelCell)
            Dim p2 As Control = dash.RemovePanel(panelIndex, panelCell)
            dash.CellPanel(thisPanelIndex, thisPanelCell) = p
            dash.CellPanel(panelIndex, panelCell) = Me
        End If
    End Sub

    Private Sub lblName_DragOver(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lblName.DragOver

    End Sub

    Private Sub picSelectPanel_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picSelectPanel.MouseHover, picPreferences.MouseHover
        ' Serves the designer buttons and every button added by AddButtonToHeader. The popup opens
        ' at the cursor, 10 pixels lower, and stays on top.
        Dim hop As HelperPopup = CType(CType(sender, Control).Tag, HelperPopup)
        If Not hop Is Nothing Then
            popup.Image = hop.Image
            popup.HelpText = hop.Text
            popup.TopMost = True
            popup.Left = Cursor.Position.X
            popup.Top = Cursor.Position.Y + 10
            popup.Show()
        End If
    End Sub

    Private Sub toolbarButtons_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picSelectPanel.MouseLeave, picPreferences.MouseLeave
        ' Hides the shared popup, whichever button it was shown for.
        popup.Hide()
    End Sub

#End Region

End Class
