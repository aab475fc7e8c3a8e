''' <summary>
''' Lays out CellStrips in pnlStrips, one per row or column, with a Splitter between each pair. Each
''' strip's share of the space is kept as a fraction so it survives resizing. Strips and splitters
''' are looked up by a Name that encodes their index.
''' </summary>
Public Class DashboardGrid


#Region " DashboardGrid Member Variables "

    'Flag to AddStrip function as to whether it should resize immediately upon adding
    Private _AllowResizeWhenAddingStrip As Boolean = True

    'List of each row/column size
    Private _StripSizes As New ArrayList

    'List of the panels refreshing at any given moment
    Private _PanelsRefreshing As New ArrayList

#End Region

#Region " Dashboard Default Colors "

    Private _Color1 As System.Drawing.Color
    Private _Color2 As System.Drawing.Color
    Private _Color3 As System.Drawing.Color
    Private _TextColor As System.Drawing.Color

    Public Property Color1() As System.Drawing.Color
        <System.Diagnostics.DebuggerStepThrough()> Get
            ' An unset Color is Color.Empty, whose Name is "0", and setting the property to
            ' Nothing, as Reset does, gives the same value. Defaults are filled in only when
            ' Color1, Color2 and TextColor are all empty. The palette depends on which getter runs
            ' first: Color1 or Color2 fill in the light colors with black text.
            If _Color1.Name = "0" AndAlso _Color2.Name = "0" AndAlso _TextColor.Name = "0" Then 'Only null if user hasn't set it AND designer hasn't updated it
                _Color1 = System.Drawing.Color.FromArgb(&H0, &HF7, &HF3, &HF7)
                _Color2 = System.Drawing.Color.White
                _Color3 = _Color1
                _TextColor = System.Drawing.Color.Black
            End If
            Return _Color1
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Me._Color1 = Value
        End Set
    End Property

    Public Property Color2() As System.Drawing.Color
        <System.Diagnostics.DebuggerStepThrough()> Get
            If _Color1.Name = "0" AndAlso _Color2.Name = "0" AndAlso _TextColor.Name = "0" Then 'Only null if user hasn't set it AND designer hasn't updated it
                _Color1 = System.Drawing.Color.FromArgb(&H0, &HF7, &HF3, &HF7)
                _Color2 = System.Drawing.Color.White
                _Color3 = _Color1
                _TextColor = System.Drawing.Color.Black
            End If
            Return _Color2
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Me._Color2 = Value
        End Set
    End Property

    Public Property Color3() As System.Drawing.Color
        <System.Diagnostics.DebuggerStepThrough()> Get
            ' This falls back to the _Color1 field, not the Color1 property, so it never triggers
            ' the defaults. If _Color1 is still empty, Color3 stays empty and is checked again on
            ' the next read.
            If _Color3.Name = "0" Then _Color3 = _Color1
            Return _Color3
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Me._Color3 = Value
        End Set
    End Property

    Public Property TextColor() As System.Drawing.Color
        <System.Diagnostics.DebuggerStepThrough()> Get
            ' This is the same test as in Color1, but here it fills in the system control colors.
            If _Color1.Name = "0" AndAlso _Color2.Name = "0" AndAlso _TextColor.Name = "0" Then 'Only null if user hasn't set it AND designer hasn't updated it
                _Color1 = System.Drawing.SystemColors.Control
                _Color2 = System.Drawing.SystemColors.ControlLightLight
                _Color3 = _Color1
                _TextColor = System.Drawing.SystemColors.ControlText
            End If
            Return _TextColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Me._TextColor = Value
        End Set
    End Property

#End Region

#Region " DashboardGrid Events "

    Public Event CellResized(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs)

    ''' <summary>
    ''' Occurs just after a user clicks on the "New Dashboard" menu item, just before the DashboardGrid gets reset
    ''' </summary>
    ''' <param name="sender">The DashboardGrid whose Reset method has been invoked</param>
    ''' <param name="e">Allows the user to cancel the Reset if desired</param>
    ''' <remarks></remarks>
    Public Event PreDashboardReset(ByVal sender As Object, ByRef e As System.ComponentModel.CancelEventArgs)

    ''' <summary>
    ''' Occurs after a new dashboard has been added to the grid
    ''' </summary>
    ''' <param name="sender">The DashboardGrid whose Reset method was invoked</param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Event PostDashboardReset(ByVal sender As Object, ByVal e As EventArgs)

    Public Event PanelsRefreshComplete As System.EventHandler

#End Region

#Region " DashboardGrid Enums "

    ''' <summary>
    ''' Horizontal places vertical CellStrips side by side as columns, and Vertical stacks
    ''' horizontal CellStrips as rows.
    ''' </summary>
    Public Enum Orientations
        Horizontal
        Vertical
    End Enum

#End Region

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Initialize pnlBorder and pnlStrip properties, add the initial 'Add Strip' PictureBox, and set the border sizes appropriately
        If Orientation = Orientations.Horizontal Then
            ' The border holding the add button sits where new strips are added: right for
            ' columns, bottom for rows.
            pnlBorder.Width = 27
            pnlBorder.Dock = DockStyle.Right
        Else
            pnlBorder.Height = 27
            pnlBorder.Dock = DockStyle.Bottom
        End If
        ' Every grid starts with one strip, and Deserialize relies on strip 0 existing.
        AddStrip()

        'Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub DashboardGrid_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged

    End Sub

#Region "Properties"

#Region " NumStrips "

    Private _NumStrips As Integer

    Public ReadOnly Property NumStrips() As Integer
        Get
            Return _NumStrips
        End Get
    End Property

#End Region

#Region " NumCells "

    ''' <summary>
    ''' The number of cells located in a given strip
    ''' </summary>
    ''' <param name="StripIndex">The index of the strip (from left to right)</param>
    ''' <returns>Returns the number of cells in the strip</returns>
    ''' <remarks></remarks>
    Default Public ReadOnly Property NumCells(ByVal StripIndex As Integer) As Integer
        Get
            ' StripIndex must name an existing strip, because GetStrip returns Nothing otherwise.
            Return GetStrip(StripIndex).NumCells
        End Get
    End Property

#End Region

#Region " Orientation "
    ''' <summary>
    ''' Nothing in this class assigns this after initialization, so strips are rows added at the
    ''' bottom.
    ''' </summary>
    Private _Orientation As Orientations = Orientations.Vertical
    Public ReadOnly Property Orientation() As Orientations
        Get
            Return Me._Orientation
        End Get
    End Property
#End Region

#Region " Strips "
    Private _Strips As ArrayList
    Public ReadOnly Property Strips() As ArrayList
        Get
            If _Strips Is Nothing Then _Strips = New ArrayList
            Return _Strips
        End Get
    End Property
#End Region

#Region " Splitters "
    Private _Splitters As ArrayList
    Public ReadOnly Property Splitters() As ArrayList
        Get
            If _Splitters Is Nothing Then _Splitters = New ArrayList
            Return _Splitters
        End Get
    End Property
#End Region

#Region " AllowResizeWhenAddingStrip "

    Friend Property AllowResizeWhenAddingStrip() As Boolean
        Get
            Return _AllowResizeWhenAddingStrip
        End Get
        Set(ByVal Value As Boolean)
            _AllowResizeWhenAddingStrip = Value
        End Set
    End Property

#End Region

#Region " StripSizes "

    'This stores the sizes of each of the strips in the dashboard (In case they are resized or the dashboard
    'itself is resized
    Private ReadOnly Property StripSizes() As System.Collections.ArrayList
        Get
            Return _StripSizes
        End Get
    End Property

#End Region

#Region " PanelsRefreshing "

    Private ReadOnly Property PanelsRefreshing() As System.Collections.ArrayList
        Get
            Return Me._PanelsRefreshing
        End Get
    End Property

#End Region

    Public ReadOnly Property ParentDashboard() As Dashboard
        Get
            ' The grid must sit directly in a Dashboard, and ErrorController depends on this.
            Return Me.Parent
        End Get
    End Property

    Public ReadOnly Property ErrorController() As ErrorController
        Get
            Return ParentDashboard.ErrorController
        End Get
    End Property

#End Region

#Region " DashboardGrid Event Handlers "

    Private Sub Dashboard_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs once on load so the add button is placed before the border is ever resized.
        pnlBorder_Resize(Nothing, Nothing)
    End Sub

    Private Sub pnlBorder_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pnlBorder.Resize
        If Orientation = Orientations.Horizontal Then
            ' Centers the button across the border. A 150-pixel border with a 24-pixel image gives
            ' (150 - 24) / 2 = 63.
            picAddStrip.Top = (pnlBorder.Height - picAddStrip.Height) / 2
            picAddStrip.Left = 3
        ElseIf Orientation = Orientations.Vertical Then
            picAddStrip.Left = (pnlBorder.Width - picAddStrip.Width) / 2
            picAddStrip.Top = 3
        End If
    End Sub

    Private Sub picAddStrip_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picAddStrip.Click
        AddStrip()

        'Begin by presenting the user with a PanelWizard
        Dim Wiz As New PanelWizard
        ' The new strip is the last one, and its first cell is expected to hold its panel as its
        ' first control.
        Wiz.Panel = Me.GetStrip(Me.NumStrips - 1).GetCell(0).Controls(0)

        ' The panel is replaced and refreshed only on OK. Otherwise the new strip keeps its
        ' initial panel.
        If Wiz.ShowDialog(Me.ParentForm) = DialogResult.OK Then
            Me.GetStrip(Me.NumStrips - 1)(0) = Wiz.Panel
            Me.GetStrip(Me.NumStrips - 1)(0).BeginRefreshData(True)
        End If
    End Sub
    ''' <summary>
    ''' When a Cell in a CellStrip is resized, ends up triggering the CellStrip.CellResized event.  Raises the 
    ''' DashboardGrid's CellResized event instead
    ''' </summary>
    ''' <param name="sender">The CellStrip whose cell was resized</param>
    ''' <param name="e">Used to determine the ID of the cell in the CellStrip that was resized</param>
    ''' <remarks></remarks>
    Private Sub CellStrip_CellResized(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs)
        ' The sender stays the CellStrip, not this grid.
        RaiseEvent CellResized(sender, e)
    End Sub
    ''' <summary>
    ''' When a user moves one of the Splitters in between the CellStrips, records the sizes of the strips and the dashboard
    ''' </summary>
    ''' <param name="sender">The Splitter that was moved</param>
    ''' <param name="e">Used to determine the location of the splitter</param>
    ''' <remarks></remarks>
    Private Sub Splitter_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs)
        ' Records the new fractions so a later resize of the grid keeps these proportions.
        SetStripSizes()
    End Sub

    Private Sub Dashboard_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        ' The stored fractions are used instead of even spacing, so a splitter layout scales with
        ' the control. A 0.25 strip grows from 100 to 150 pixels when the panel grows from 400 to
        ' 600.
        ResizeAll()
    End Sub

#End Region

#Region " Serialization "

    Public Sub Serialize(ByRef xw As System.Xml.XmlWriter)
        ' The output is a Structure element holding a Size element with Width and Height, followed
        ' by each strip's own output.
        xw.WriteStartElement("Structure")

        'Size
        xw.WriteStartElement("Size")
        xw.WriteAttributeString("Width", Me.Width)
        xw.WriteAttributeString("Height", Me.Height)
        xw.WriteEndElement()

        Dim i As Integer = 0
        ' Strips are written in list order, which matches strip index order, so Deserialize
        ' rebuilds them at the same indices.
        For Each TheStrip As CellStrip In Me.Strips
            TheStrip.Serialize(xw)
        Next
        xw.WriteEndElement()
    End Sub

    Public Sub Deserialize(ByVal reader As System.Xml.XmlReader)
        ' This does nothing unless the reader is on the Structure start element. It reads until
        ' the matching end element or the end of input.
        If reader.NodeType = Xml.XmlNodeType.Element AndAlso reader.LocalName = "Structure" Then
            Me.SuspendLayout()

            Dim NumComponents As Integer = 0
            Do
                reader.Read()
                If reader.NodeType = Xml.XmlNodeType.Element Then
                    Select Case reader.LocalName
                        Case "Strip"
                            Me.AllowResizeWhenAddingStrip = False
                            ' The grid starts with strip 0 from the constructor or Reset, so the
                            ' first Strip element loads into that strip and each later one adds a
                            ' strip first. Adding suspends respacing, so the new strip's stored
                            ' size stays 0 here. Only strip 0 is expected to exist beforehand.
                            If NumComponents > 0 Then Me.AddStrip()
                            Me.AllowResizeWhenAddingStrip = True
                            Try
                                ' A strip that fails to load is logged and skipped, but
                                ' NumComponents still advances, so the next Strip element goes to
                                ' the next index.
                                Me.GetStrip(NumComponents).Deserialize(reader)
                            Catch exc As Exception
                                Logging.WriteToLog("Error DashboardGrid.Deserialize: " & exc.ToString, Logging.DiagnosticLevel.ErrorLog)
                            End Try
                            NumComponents += 1
                        Case "Size"
                            ' These conversions are outside the Try, so a non-numeric size ends
                            ' the load with an exception. Changing the size raises SizeChanged,
                            ' which reapplies the stored strip fractions.
                            Me.Width = CInt(reader.Item("Width"))
                            Me.Height = CInt(reader.Item("Height"))
                    End Select
                End If
            Loop While reader.NodeType <> Xml.XmlNodeType.None AndAlso Not (reader.NodeType = Xml.XmlNodeType.EndElement AndAlso reader.LocalName = "Structure")
            Me.ResumeLayout()
            ' The grid is made visible after loading, whatever its visibility was before.
            Me.Visible = True
        End If
    End Sub

#End Region

#Region " DashboardGrid Functions "

    ''' <summary>
    ''' Adds a new strip to the control
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AddStrip()
        Me.SuspendLayout()

        ' Cell resizing on the existing strips is switched off while the new strip is added and
        ' docked, then switched back on below.
        Me.AllowCellResizing(False)

        'Add the new strip
        Dim NewStrip As CellStrip
        If Me.Orientation = Orientations.Horizontal Then
            NewStrip = New CellStrip(CellStrip.Orientations.Vertical, Me.pnlStrips.Height)
        Else
            NewStrip = New CellStrip(CellStrip.Orientations.Horizontal, Me.pnlStrips.Width)
        End If
        ' The strip is named by its index before _NumStrips is incremented, so the third strip
        ' becomes Strip2. GetStrip depends on this naming.
        NewStrip.Name = "Strip" & Me.NumStrips
        Me.Strips.Add(NewStrip)
        AddHandler NewStrip.CellResized, AddressOf CellStrip_CellResized
        ' _NumStrips is still the old count, so this tests for the first strip. That strip fills
        ' whatever the docked strips leave over, while each later strip docks to the right or
        ' bottom edge with a splitter.
        If Me.NumStrips = 0 Then
            NewStrip.Dock = DockStyle.Fill
        Else
            'Add a row/column resizer
            Dim newSplitter As New Splitter
            newSplitter.Dock = IIf(Orientation = Orientations.Horizontal, DockStyle.Right, DockStyle.Bottom)
            newSplitter.Name = "Splitter" & Me.NumStrips
            pnlStrips.Controls.Add(newSplitter)
            ' Docking runs from the back of the z-order forward, so the splitter is sent back
            ' first and the new strip after it. The strip then docks against the edge and the
            ' splitter sits right beside it, next to the strip it resizes. Swapping these two
            ' SendToBack calls would put the splitter at the edge instead.
            newSplitter.SendToBack()
            AddHandler newSplitter.SplitterMoved, AddressOf Splitter_SplitterMoved
            Me.Splitters.Add(newSplitter)
            NewStrip.Dock = IIf(Orientation = Orientations.Horizontal, DockStyle.Right, DockStyle.Bottom)
        End If
        ' This adds the entry that ResizeAll fills in. It stays 0 when resizing is held off during
        ' Deserialize.
        StripSizes.Add(0)
        pnlStrips.Controls.Add(NewStrip)
        NewStrip.SendToBack()
        Me._NumStrips += 1
        ' pnlBorder belongs to this control, not to pnlStrips. Keeping it at the back docks it to
        ' its edge before pnlStrips fills the rest.
        pnlBorder.SendToBack()

        'Once the first strip is there, the user can once again resize the rows and columns
        If AllowResizeWhenAddingStrip Then ResizeAll(True) 'If AddStrip is being called upon a resize event, it doesn't need to resize again.

        Me.AllowCellResizing(True)
        Me.ResumeLayout()

    End Sub

    ''' <summary>
    ''' Removes the panel at the given coordinates
    ''' </summary>
    ''' <param name="StripIndex">The index of the strip containing the panel to be deleted</param>
    ''' <param name="CellIndex">The index in the strip of the cell to be deleted</param>
    ''' <remarks></remarks>
    Public Function RemovePanel(ByVal StripIndex As Integer, ByVal CellIndex As Integer) As BasePanel
        ' Indices at or past the end are ignored.
        If StripIndex < Me.NumStrips AndAlso CellIndex < Me.NumCells(StripIndex) Then
            Return GetStrip(StripIndex).RemovePanel(CellIndex, False)
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Deletes a cell (and hence, a panel) from the strip and then resize the DashboardGrid
    ''' </summary>
    ''' <param name="StripIndex">The index of the strip containing the cell to be deleted</param>
    ''' <param name="CellIndex">The index in the strip of the cell to be deleted</param>
    ''' <remarks></remarks>
    Public Sub RemoveCell(ByVal StripIndex As Integer, ByVal CellIndex As Integer)
        ' This refuses to remove the only cell of the only strip, so it never leaves the grid
        ' empty. A strip whose last cell goes is removed with it.
        If StripIndex < Me.NumStrips AndAlso (Me.NumStrips <> 1 OrElse Me.GetStrip(StripIndex).NumCells <> 1) Then
            Me.GetStrip(StripIndex).RemoveCell(CellIndex)
            If Me.GetStrip(StripIndex).NumCells = 0 Then Me.RemoveStrip(StripIndex)
        End If
    End Sub

    ''' <summary>
    ''' Removes a given strip from the grid, re-names the other strips and corresponding splitters,
    ''' fixes the dashboard's "Dock" property if the first strip was deleted, and resizes the dashboard.
    ''' </summary>
    ''' <param name="Index">The index of the strip to be deleted</param>
    ''' <remarks></remarks>
    Friend Sub RemoveStrip(ByVal Index As Integer)
        If Index < NumStrips Then
            Me.AllowCellResizing(False)

            'Verify that the strip that needs to be removed exists and get a reference to it
            'along with the splitter on its left and remove them both from the DashboardGrid
            Dim theStrip, theSplitter As Control
            theStrip = Me.GetStrip(Index)
            ' Strip 0 has no splitter of its own, and every later strip k was added together with
            ' Splitter k. Removing the first strip therefore takes Splitter1, and the renaming
            ' below shifts the remaining splitters down.
            theSplitter = Me.GetSplitter(IIf(Index = 0, Index + 1, Index))
            If Not theStrip Is Nothing Then
                Strips.Remove(theStrip)
                pnlStrips.Controls.Remove(theStrip)
                CType(theStrip, CellStrip).Close()
                RemoveHandler CType(theStrip, CellStrip).CellResized, AddressOf CellStrip_CellResized
                theStrip = Nothing
            End If
            If Not theSplitter Is Nothing Then
                Splitters.Remove(theSplitter)
                RemoveHandler CType(theSplitter, Splitter).SplitterMoved, AddressOf Splitter_SplitterMoved
                pnlStrips.Controls.Remove(theSplitter)
                theSplitter.Dispose()
                theSplitter = Nothing
            End If
            Me._NumStrips -= 1

            'Renames the subsequent CellStrips and their corresponding Splitters
            For i As Integer = Index + 1 To Me.NumStrips

                ' This runs after _NumStrips is decremented, so i covers the old indices above
                ' Index. Renaming in ascending order keeps each target name free. With four strips
                ' and Index 1, Strip2 becomes Strip1, then Strip3 becomes Strip2, and the
                ' splitters shift the same way.
                Me.GetStrip(i).Name = "Strip" & i - 1
                theSplitter = Me.GetSplitter(i)
                If Not theSplitter Is Nothing Then theSplitter.Name = "Splitter" & i - 1

            Next

            'If the first strip was deleted, the second strip is now the first strip, so it's dock
            'value must be changed to Fill (otherwise, the control will not function properly
            If Index = 0 Then

                theStrip = Me.GetStrip(0)
                If Not theStrip Is Nothing Then theStrip.Dock = DockStyle.Fill

            End If

            'Reset the dashboard
            ResizeAll(True)

            Me.AllowCellResizing(True)
        End If
    End Sub

    Private Sub AllowCellResizing(ByVal Value As Boolean)
        For Each TheStrip As CellStrip In Me.Strips
            TheStrip.AllowResize = Value
        Next
    End Sub

    ''' <summary>
    ''' Resizes all of the CellStrips according to their indiviual stored sizes
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ResizeAll()
        ResizeAll(False)
    End Sub

    Public Sub ResizeAll(ByVal SpaceEvenly As Boolean)
        'Keeps a record as to whether our grid is actually visible so we can temporarily set 
        'it's visibility to false and make the whole resizing process imperceptible to the user
        Dim theVisibility As Boolean = Me.Visible
        Me.Visible = False

        'If resizing for the first time or if the user wants to respace strips
        If SpaceEvenly Then

            For i As Integer = 0 To Me.NumStrips - 1
                ' NumStrips is an Integer, but / is floating-point division, so three strips get
                ' 0.333 each, not 0. With no strips the loop does not run.
                Me.StripSize(i) = 1 / Me.NumStrips
            Next

        Else

            For i As Integer = 0 To Me.NumStrips - 1
                ' This reapplies the fractions recorded by SetStripSizes, so proportions survive a
                ' resize of the control.
                Me.StripSize(i) = CSng(Me.StripSizes(i))
            Next

        End If

        Me.Visible = theVisibility

    End Sub

    ''' <summary>
    ''' When a user resizes cell strips, stores the sizes of all the strips in case the panel gets resized
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetStripSizes()
        For i As Integer = 0 To Me.NumStrips - 1
            If Me.Orientation = Orientations.Horizontal Then
                ' This stores each strip's share of pnlStrips, so a 100-pixel column in a
                ' 400-pixel panel is stored as 0.25.
                Me.StripSize(i) = Me.GetStrip(i).Width / Me.pnlStrips.Width
            ElseIf Me.Orientation = Orientations.Vertical Then
                Me.StripSize(i) = Me.GetStrip(i).Height / Me.pnlStrips.Height
            End If
        Next
    End Sub

    ''' <summary>
    ''' Handles the conversion from a string-based name to the explicit CellStrip control
    ''' </summary>
    ''' <param name="Index"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetStrip(ByVal Index As Integer) As CellStrip
        ' Strips and splitters are found by Name among the direct children of pnlStrips. Lookups
        ' only work while names run Strip0 to StripN-1, as AddStrip and RemoveStrip keep them. An
        ' unknown index gives Nothing.
        Dim results() As Control = pnlStrips.Controls.Find("Strip" & Index, False)
        If results.Length >= 1 Then
            Return results(0)
        Else
            Return Nothing
        End If
    End Function

    Friend Function GetSplitter(ByVal Index As Integer) As Splitter
        Dim results() As Control = pnlStrips.Controls.Find("Splitter" & Index, False)
        If results.Length >= 1 Then
            Return results(0)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Provides read access to the Panel contained at the given coordinates - though these are
    ''' not the coordinates that most users are used to!
    ''' </summary>
    ''' <param name="StripIndex"></param>
    ''' <param name="CellIndex"></param>
    ''' <value>The BasePanel contained by Strip[StripIndex][CellIndex].Controls[0]</value>
    ''' <returns>The BasePanel contained by Strip[StripIndex][CellIndex].Controls[0]</returns>
    ''' <remarks>This method is unsafe, because it assumes that each cell contains only one control,
    ''' the CellString</remarks>
    Private ReadOnly Property Cell(ByVal StripIndex As Integer, ByVal CellIndex As Integer) As Panel
        Get
            Dim TheCell As Control
            If StripIndex < Me.NumStrips Then
                Dim TheStrip As CellStrip = Me.GetStrip(StripIndex)
                If Not TheStrip Is Nothing AndAlso CellIndex < TheStrip.NumCells Then
                    TheCell = TheStrip.GetCell(CellIndex)

                    Return TheCell.Controls(0)
                End If
            End If

            Return Nothing
        End Get
    End Property

    Public Property StripSize(ByVal Index As Integer) As Single
        Get
            Return Me.StripSizes(Index)
        End Get
        Set(ByVal Value As Single)
            Me.StripSizes(Index) = Value
            If Me.Orientation = Orientations.Horizontal Then
                ' This stores the fraction and applies it in pixels, so 0.25 of a 400-pixel panel
                ' gives 100. Index must be within StripSizes and name an existing strip.
                Me.GetStrip(Index).Width = Me.StripSizes(Index) * Me.pnlStrips.Width
            ElseIf Me.Orientation = Orientations.Vertical Then
                Me.GetStrip(Index).Height = Me.StripSizes(Index) * Me.pnlStrips.Height
            End If
        End Set

    End Property

    ''' <summary>
    ''' Refreshes all the panels in the Dashboard
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RefreshAllPanels()

        'Add all of the panels to PanelsRefreshing
        For Each TheStrip As CellStrip In Me.Strips

            For i As Integer = 0 To TheStrip.NumCells - 1

                ' Every panel is listed before any refresh begins. A panel that finishes at once
                ' inside BeginRefreshData therefore cannot empty the list and raise
                ' PanelsRefreshComplete while others have not started. With no panels at all, the
                ' event is never raised.
                Me.PanelsRefreshing.Add(TheStrip(i))

            Next

        Next

        'All panels have been added to PanelsRefreshing,
        'begin refreshing their data and add a handler to
        'the FinishedRefresh event
        For Each TheStrip As CellStrip In Me.Strips

            For i As Integer = 0 To TheStrip.NumCells - 1

                ' Each handler is removed again in FinishedPanelRefresh when that panel reports
                ' back.
                AddHandler TheStrip(i).FinishedRefresh, AddressOf Me.FinishedPanelRefresh
                TheStrip(i).BeginRefreshData(True)

            Next

        Next

    End Sub
    ''' <summary>
    ''' Handles the event of an individual panel finishing it's refresh.  When PanelsRefreshing.Count = 0,
    ''' the all the panels are done refreshing
    ''' </summary>
    ''' <param name="sender">An individual panel in a strip in the Dashboard</param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FinishedPanelRefresh(ByVal sender As Object, ByVal e As EventArgs)
        'Remove the event from the panel that triggered the event
        RemoveHandler CType(sender, WelvoVia.BasePanel).FinishedRefresh, AddressOf FinishedPanelRefresh

        'Remove the panel from the list of panels refreshing
        PanelsRefreshing.Remove(sender)

        'Lastly, if all the panels in the Dashboard are done refreshing, raise the event
        If PanelsRefreshing.Count = 0 Then
            ' This is raised each time the list drains to empty.
            RaiseEvent PanelsRefreshComplete(Me, New System.EventArgs)
        End If
    End Sub

#End Region

#Region " Dashboard Reset "

    ''' <summary>
    ''' Resets the size of the strips and removes panels from their cells.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Reset()
        Reset(False)
    End Sub

    ''' <summary>
    ''' Resets the size of the strips and removes panels from their cells.
    ''' </summary>
    ''' <param name="ShowPanelWizard">If true, when the Dashboard resets, launches the PanelWizard</param>
    ''' <remarks></remarks>
    Public Sub Reset(ByVal ShowPanelWizard As Boolean)

        'First give our main form a chance to warn the user that the dashboard could be deleted with an event
        Dim e As New System.ComponentModel.CancelEventArgs(False)
        ' Raised before anything changes. A handler that sets Cancel leaves the grid untouched.
        RaiseEvent PreDashboardReset(Me, e)

        'If the event is canceled, let's cancel... Otherwise, let's do our thing
        If e.Cancel Then Exit Sub

        'Begin by removing all the panels and reseting the strips to their default size
        Dim theVisibility As Boolean = Me.Visible
        Me.Visible = False
        For i As Integer = 0 To Me.NumStrips - 1
            ' The loop bound is fixed when the loop starts, so it runs once per original strip.
            ' Index 0 is always the one removed because RemoveStrip renames the remaining strips
            ' down to start at 0.
            Me.RemoveStrip(0)
        Next

        'Then set the colors back to the original DashboardGrid colors
        Me.Color1 = Nothing
        Me.Color2 = Nothing
        Me.TextColor = Nothing
        ' 1000 ^ 2 * 10 is 10,000,000 bytes.
        GC.AddMemoryPressure(1000 ^ 2 * 10)
        GC.Collect()
        Me.AddStrip()

        'If the user enacts Reset by clicking "New Dashboard", then we'll want to display the PanelWizard
        If ShowPanelWizard AndAlso Me.NumStrips = 1 AndAlso Me.NumCells(0) = 1 Then
            Dim Wiz As New PanelWizard
            Wiz.Panel = Me.CellPanel(0, 0)
            If Wiz.ShowDialog(Me.ParentForm) = DialogResult.OK Then
                Me.CellPanel(0, 0) = Wiz.Panel
                Me.CellPanel(0, 0).BeginRefreshData(True)
            End If
        End If
        ' Visibility is restored before PostDashboardReset, so its handlers see the final state.
        Me.Visible = theVisibility

        'Let our parent dashboard know about the reset
        RaiseEvent PostDashboardReset(Me, New EventArgs)

    End Sub

    ''' <summary>
    ''' Gets all the panels in the current instance of DashboardGrid
    ''' </summary>
    ''' <returns>An array of the all the panels in the DashboardGrid</returns>
    ''' <remarks></remarks>
    Public Function GetAllPanels() As BasePanel()
        Dim PanelList As New ArrayList
        For Each TheStrip As CellStrip In Me.Strips
            For i As Integer = 0 To TheStrip.NumCells - 1
                PanelList.Add(TheStrip(i))
            Next
        Next
        ' Panels come out strip by strip, then cell by cell.
        Return PanelList.ToArray(GetType(BasePanel))
    End Function

#End Region

#Region " Display Style Handling "

    ''' <summary>
    ''' Gets the panel in the Dashboard with the given ID
    ''' </summary>
    ''' <param name="ID">The ID of the panel to retrieve</param>
    ''' <returns>Returns a reference to the panel with the desired ID, if it exists in the given DashboardGrid</returns>
    ''' <remarks>This method should not be used unless it is absolutely necessary to obtain the ID of a panel whose 
    ''' location is unknown on the DashboardGrid.  Otherwise, use a function which accepts a location on the grid and 
    ''' returns a reference to the panel at that location.</remarks>
    Public ReadOnly Property Panel(ByVal ID As String) As BasePanel
        Get
            Dim PanelList As New ArrayList
            For Each TheStrip As CellStrip In Me.Strips
                For i As Integer = 0 To TheStrip.NumCells - 1
                    ' Returns the first match in strip and cell order, or Nothing.
                    If TheStrip(i).ID = ID Then Return TheStrip(i)
                Next
            Next
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Gets the Panel stored in the cell at the given coordinates
    ''' </summary>
    ''' <param name="StripIndex">The index of the strip that contains the cell whose panel needs to be selected</param>
    ''' <param name="CellIndex">The index of the cell within the given strip that contains the cell whose panel to be selected</param>
    ''' <value>The new BasePanel that will be contained in the selected coordinates</value>
    ''' <returns>The selected BasePanel at the indicated coordinates, or Nothing if the coordinates do not exist</returns>
    ''' <remarks>If the indicated location exists the sets a new panel at the indicated location.</remarks>
    Public Property CellPanel(ByVal StripIndex As Integer, ByVal CellIndex As Integer) As BasePanel
        Get
            ' Both bounds are checked here. Out-of-range coordinates read as Nothing, and writes
            ' to them are ignored.
            If StripIndex >= 0 AndAlso StripIndex < NumStrips Then
                If CellIndex >= 0 AndAlso CellIndex < GetStrip(StripIndex).NumCells Then
                    Return Me.GetStrip(StripIndex)(CellIndex)
                End If
            End If
            Return Nothing
        End Get
        Set(ByVal Value As BasePanel)
            If StripIndex >= 0 AndAlso StripIndex < NumStrips Then
                If CellIndex >= 0 AndAlso CellIndex < GetStrip(StripIndex).NumCells Then
                    GetStrip(StripIndex)(CellIndex) = Value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets the first Panel in the Dashboard that uses the indicated DisplayStyle
    ''' </summary>
    ''' <param name="DisplayStyleName">The name of the application-wide DisplayStyle object that is being applied to any number of panels in the Dashboard</param>
    ''' <value>The BaseDisplayStyle that the user wants to assign to a panel inside the Dashboard</value>
    ''' <returns>The DisplayStyle of the first panel found in the Dashboard that uses the indicated DisplayStyle</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property CellPanel(ByVal DisplayStyleName As String) As BaseDisplayStyle
        Get
            For Each TheStrip As CellStrip In Me.Strips
                For i As Integer = 0 To TheStrip.NumCells - 1
                    ' This returns the style, not a panel: the first style in strip and cell order
                    ' whose StyleName matches. Panels with no style are skipped.
                    If Not TheStrip(i).DisplayStyle Is Nothing AndAlso TheStrip(i).DisplayStyle.StyleName = DisplayStyleName Then Return TheStrip(i).DisplayStyle
                Next
            Next
            Return Nothing
        End Get
    End Property

#End Region

End Class
