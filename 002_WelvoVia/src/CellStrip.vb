''' <summary>
''' A user control that lays out a row or column of resizable cells, each hosting one BasePanel,
''' with a button on its trailing border for adding more cells. Each cell's size is kept as a
''' fraction of the strip's width or height in CellSizes. ResizeAll turns those fractions into pixel
''' sizes whenever the strip changes size, and SetCellSizes turns pixel sizes back into fractions
''' after a splitter drag. Cells are found by their names "Cell0", "Cell1" and so on, and splitters
''' by "SplitterN", so AddCell and RemoveCell keep those numbers contiguous. Serialize and
''' Deserialize write and read the same Strip/Cell/Panel XML shape, so a saved layout can be loaded
''' back.
''' </summary>
Public Class CellStrip
    Inherits System.Windows.Forms.UserControl

#Region "Declarations"
    ''' <summary>
    ''' Horizontal lays cells side by side, docked to the right, with the border on the right;
    ''' Vertical stacks them, docked to the bottom, with the border at the bottom.
    ''' </summary>
    Enum Orientations
        Horizontal = 0
        Vertical = 1
    End Enum

    ''' <summary>
    ''' Must match the number of entries in CellSizes and the number of Cell controls in pnlCells.
    ''' </summary>
    Private _NumCells As Integer = 0
    Private _Orientation As Orientations = Orientations.Vertical
    Private _AllowResize As Boolean = True
    ''' <summary>
    ''' Holds one fraction per cell, indexed by the number in the cell's name; for example, 0.25
    ''' means a quarter of the strip's width (Horizontal) or height (Vertical).
    ''' </summary>
    Private CellSizes As New ArrayList
#End Region
#Region "Events"
    ''' <summary>
    ''' Raised after a splitter drag, once the stored fractions have been recalculated from the new
    ''' pixel sizes.
    ''' </summary>
    Public Event CellResized(ByVal sender As Object, ByVal e As SplitterEventArgs)
#End Region
#Region "Constructor"
    Public Sub New()
        ' Defaults to a horizontal strip 100 pixels wide.
        MyClass.New(Orientations.Horizontal, 100)
    End Sub
    Public Sub New(ByVal Orientation As Orientations, ByVal Size As Integer)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        _Orientation = Orientation
        ' The 27-pixel border strip holds the add-cell button. Size sets only the dimension that
        ' runs along the strip.
        If Orientation = Orientations.Horizontal Then
            pnlBorder.Width = 27
            pnlBorder.Dock = DockStyle.Right
            Me.Width = Size
        Else
            pnlBorder.Height = 27
            pnlBorder.Dock = DockStyle.Bottom
            Me.Height = Size
        End If
        ' Every strip starts with one cell, and Deserialize relies on that cell existing.
        Me.AddCell()

    End Sub
#End Region
#Region "Properties"
    Public ReadOnly Property Orientation() As Orientations
        Get
            Return _Orientation
        End Get
    End Property
    Public ReadOnly Property NumCells() As Integer
        Get
            Return _NumCells
        End Get
    End Property
    ''' <summary>
    ''' While False, ResizeAll does nothing. Deserialize sets it so that adding cells does not reset
    ''' sizes that were already loaded.
    ''' </summary>
    Friend Property AllowResize() As Boolean
        Get
            Return _AllowResize
        End Get
        Set(ByVal Value As Boolean)
            _AllowResize = Value
        End Set
    End Property
#End Region
#Region "Save/Load Configuration Data"
    ''' <summary>
    ''' Writes the strip's fraction, then one Cell element per index with its fraction and, nested
    ''' inside it, the hosted panel's type name, ID, title and the panel's own data.
    ''' </summary>
    Public Overridable Sub Serialize(ByRef xw As Xml.XmlWriter)
        xw.WriteStartElement("Strip")
        xw.WriteAttributeString("SizePct", StripSize)
        For i As Integer = 0 To NumCells - 1
            xw.WriteStartElement("Cell")
            xw.WriteAttributeString("SizePct", CellSize(i))
            If Me.Panel(i) IsNot Nothing Then
                xw.WriteStartElement("Panel")
                xw.WriteAttributeString("PanelType", Globals.PluginController.GetPanelName(Panel(i).GetType))
                xw.WriteAttributeString("ID", Me.Panel(i).ID)
                xw.WriteAttributeString("Title", Me.Panel(i).Title)
                Me.Panel(i).Serialize(xw)
                xw.WriteEndElement()    'Panel
            End If
            xw.WriteEndElement()    'Cell
        Next
        xw.WriteEndElement()    'Strip
    End Sub
    ''' <summary>
    ''' Expects the reader to be positioned on a Strip element and reads forward until the matching
    ''' end tag or the end of input. A Panel element is placed in the most recently read cell, at
    ''' index i - 1.
    ''' </summary>
    Public Overridable Sub Deserialize(ByRef reader As Xml.XmlReader)
        If reader.NodeType = Xml.XmlNodeType.Element AndAlso reader.LocalName = "Strip" Then
            Me.StripSize = reader.GetAttribute("SizePct")
            Dim i As Integer = 0
            Dim PanelType As String
            Do
                reader.Read()
                If reader.NodeType = Xml.XmlNodeType.Element Then
                    Select Case reader.LocalName
                        Case "Cell"
                            AllowResize = False
                            ' The first Cell element reuses the cell created by the constructor;
                            ' each later one adds a new cell.
                            If i <> 0 Then Me.AddCell()
                            AllowResize = True
                            ' The fraction is applied straight away; for example, 0.25 on a strip
                            ' 400 pixels wide gives 100 pixels.
                            Me.CellSize(i) = reader.GetAttribute("SizePct")
                            i += 1
                        Case "Panel"
                            PanelType = reader.GetAttribute("PanelType")
                            Me.Panel(i - 1) = PanelFactory.CreateNewPanel(Globals.PluginController.GetPanelType(PanelType))
                            ' When the attribute is missing or empty, the ID and title set by the
                            ' factory are kept.
                            If reader.GetAttribute("ID") <> "" Then
                                Me.Panel(i - 1).SetID(reader.GetAttribute("ID"))
                            End If
                            If reader.GetAttribute("Title") <> "" Then
                                Me.Panel(i - 1).Title = reader.GetAttribute("Title")
                            End If
                            ' A panel that fails to load its own data is logged, and the rest of
                            ' the strip still loads.
                            Try
                                Me.Panel(i - 1).Deserialize(reader)
                            Catch ex As Exception
                                Logging.WriteToLog("Error CellStrip.Deserialize: " & ex.ToString, Logging.DiagnosticLevel.ErrorLog)
                            End Try
                    End Select
                End If
            Loop While (reader.NodeType <> Xml.XmlNodeType.EndElement OrElse reader.LocalName <> "Strip") AndAlso reader.NodeType <> Xml.XmlNodeType.None
        End If
    End Sub
#End Region
#Region "Resize"
    Private Sub RowPanel_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Positions the add-cell button once when the control loads, not only when the border is
        ' resized.
        pnlBorder_Resize(Nothing, Nothing)
    End Sub
    Private Sub pnlBorder_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlBorder.Resize
        If Orientation = Orientations.Horizontal Then
            ' Centres the button across the border's thickness, 3 pixels from its start; for
            ' example, a height of 40 with a 16-pixel picture gives a top of 12.
            picAddCell.Top = (pnlBorder.Height - picAddCell.Height) / 2
            picAddCell.Left = 3
        ElseIf Orientation = Orientations.Vertical Then
            picAddCell.Left = (pnlBorder.Width - picAddCell.Width) / 2
            picAddCell.Top = 3
        End If
    End Sub
    Private Sub picAddCell_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picAddCell.Click
        ' The wizard edits the new cell's BlankPanel. Only on OK is its result installed and
        ' refreshed; on cancel, the blank cell stays.
        Me.AddCell()
        Dim wiz As New PanelWizard
        wiz.Panel = Me.Panel(Me.NumCells - 1)
        If wiz.ShowDialog(Me.ParentForm) = DialogResult.OK Then
            Me.Panel(Me.NumCells - 1) = wiz.Panel
            Me.Panel(Me.NumCells - 1).BeginRefreshData(True)
        End If
    End Sub
    Private Sub CellStrip_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        ' Reapplies the stored fractions, so every cell scales in proportion to the strip.
        Me.ResizeAll()
    End Sub
    Private Sub Splitter_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs)
        Me.SetCellSizes()
        RaiseEvent CellResized(sender, e)
    End Sub
#End Region
#Region "Adding/Removing Cells"
    ''' <summary>
    ''' Appends a cell at the far edge. The first cell fills the strip; each later one gets a
    ''' splitter added just before it, both docked to the same edge as the strip's orientation.
    ''' </summary>
    Friend Sub AddCell()
        Me.SuspendLayout()
        Dim NewCell As New Panel
        ' The name is the cell's index, and GetCell looks cells up by it.
        NewCell.Name = "Cell" & CStr(Me.NumCells)
        NewCell.BringToFront()
        If Me.NumCells = 0 Then
            NewCell.Dock = DockStyle.Fill
        Else
            Dim SpCell As New Splitter
            With SpCell
                .Dock = IIf(Me.Orientation = Orientations.Horizontal, DockStyle.Right, DockStyle.Bottom)
                .Name = "Splitter" & CStr(Me.NumCells)
                'Do NOT set the Background color on this cell or you will break the code that resizes 
                'the strip according to the saved size
                AddHandler .SplitterMoved, AddressOf Splitter_SplitterMoved
                pnlCells.Controls.Add(SpCell)
                NewCell.Dock = IIf(Me.Orientation = Orientations.Horizontal, DockStyle.Right, DockStyle.Bottom)
            End With
        End If
        ' Zero is a placeholder: ResizeAll(True) then gives every cell 1/NumCells, so three cells
        ' get about 0.333 each.
        CellSizes.Add(0)
        pnlCells.Controls.Add(NewCell)
        _NumCells += 1
        Me.ResizeAll(True)
        ' Each new cell starts holding a BlankPanel.
        Me.Panel(Me.NumCells - 1) = New BlankPanel
        Me.ResumeLayout()
    End Sub
    Sub ResizeAll()
        Me.ResizeAll(False)
    End Sub
    Sub ResizeAll(ByVal SpaceEvenly As Boolean)
        ' Resizing happens only when allowed, when the control's name differs from "CellStrip",
        ' and when it is visible. The control is hidden while sizes change, and its visibility is
        ' restored afterwards.
        If AllowResize = True AndAlso Me.Name <> "CellStrip" AndAlso Me.Visible = True Then
            Dim vsb As Boolean = Me.Visible
            Me.Visible = False
            'Resize all of the child cells
            If SpaceEvenly Then
                For i As Integer = 0 To NumCells - 1
                    Me.CellSize(i) = 1 / NumCells
                Next
            Else
                For i As Integer = 0 To NumCells - 1
                    Me.CellSize(i) = CellSizes(i)
                Next
            End If
            Me.Visible = vsb
        End If
    End Sub
    ''' <summary>
    ''' Recomputes each fraction from the cell's current pixel size; for example, 150 pixels of a
    ''' 600-pixel strip gives 0.25.
    ''' </summary>
    Private Sub SetCellSizes()
        For i As Integer = 0 To NumCells - 1
            If Me.Orientation = Orientations.Horizontal Then
                Me.CellSize(i) = GetCell(i).Width / Me.Width
            ElseIf Me.Orientation = Orientations.Vertical Then
                Me.CellSize(i) = GetCell(i).Height / Me.Height
            End If
        Next
    End Sub
    ''' <summary>
    ''' Searches only the direct children of pnlCells and returns Nothing if no cell has that index.
    ''' </summary>
    Friend Function GetCell(ByVal Index As Integer) As Panel
        Dim res() As Control = pnlCells.Controls.Find("Cell" & Index, False)
        If res.Length >= 1 Then
            Return res(0)
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' The getter returns the cell's first child control, or a new BlankPanel that is not attached
    ''' if the cell is empty. The setter turns Nothing into a BlankPanel and closes and disposes any
    ''' existing panel before docking the new one to fill the cell.
    ''' </summary>
    Default Friend Property Panel(ByVal Index As Integer) As BasePanel
        Get
            Dim pnl As Panel = Me.GetCell(Index)
            If pnl.Controls.Count > 0 Then
                Return pnl.Controls.Item(0)
            End If
            Return New BlankPanel
        End Get
        Set(ByVal Value As BasePanel)
            If Value Is Nothing Then Value = New BlankPanel
            Dim pnl As Panel = Me.GetCell(Index)
            If pnl.Controls.Count > 0 Then Me.RemovePanel(Index, True)
            Me.InitPanel(Value)
            pnl.Controls.Add(Value)
        End Set
    End Property
    ''' <summary>
    ''' When ClosePanel is True, the panel's display style and the panel itself are closed and
    ''' disposed, and Nothing is returned. When it is False, the panel is only detached, so the
    ''' caller can re-host it.
    ''' </summary>
    Friend Function RemovePanel(ByVal Index As Integer, ByVal ClosePanel As Boolean) As BasePanel
        'Returns a BlankPanel or GroupPanel that can be removed by the calling sub and Disposed, or a Panel that can be re-used
        Dim pnl As Panel = Me.GetCell(Index)
        If pnl.Controls.Count > 0 Then
            Dim p As BasePanel = pnl.Controls.Item(0)
            If ClosePanel Then
                If p.DisplayStyle IsNot Nothing Then p.DisplayStyle.Close()
                p.Close()
                p.Dispose()
                p = Nothing
            End If
            pnl.Controls.Clear()
            Return p    'Return the removed panel for any cleaning up that might be necessary in the calling method
        End If
        Return Nothing
    End Function
    Private Sub InitPanel(ByVal Panel As BasePanel)
        'Initiate the Panel to initially fill the Cell
        Panel.Dock = DockStyle.Fill
    End Sub
    ''' <summary>
    ''' Splitter N sits on the inner side of cell N, so index 0 has no splitter and returns Nothing.
    ''' </summary>
    Friend Function GetSplitter(ByVal Index As Integer) As Splitter
        Dim res() As Control = pnlCells.Controls.Find("Splitter" & Index, False)
        If res.Length >= 1 Then
            Return res(0)
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' The getter gives the strip's share of its parent's height (Horizontal) or width (Vertical).
    ''' </summary>
    Public Property StripSize() As Single
        Get
            If Me.Orientation = Orientations.Horizontal Then
                Return Me.Height / Me.Parent.Height
            ElseIf Me.Orientation = Orientations.Vertical Then
                Return Me.Width / Me.Parent.Width
            End If
        End Get
        Set(ByVal Value As Single)
            ' The setter hands the value to the DashboardGrid two levels up, using the text after
            ' the first five characters of Name as the index; for example, a name such as Strip3
            ' gives 3.
            CType(Me.Parent.Parent, DashboardGrid).StripSize(CType(Me.Name.Substring(5), Integer)) = Value
        End Set
    End Property
    ''' <summary>
    ''' The setter stores the fraction and sets the cell's pixel size from it; for example, 0.5 on
    ''' an 800-pixel strip gives 400. Cell0 is docked to fill, so it takes whatever space is left.
    ''' Errors are logged instead of thrown.
    ''' </summary>
    Public Property CellSize(ByVal Index As Integer) As Single
        Get
            Return CellSizes(Index)
        End Get
        Set(ByVal Value As Single)
            Try
                If Me.Orientation = Orientations.Horizontal Then
                    CellSizes(Index) = Value
                    Me.GetCell(Index).Width = Me.CellSizes(Index) * Me.Width
                ElseIf Me.Orientation = Orientations.Vertical Then
                    CellSizes(Index) = Value
                    Me.GetCell(Index).Height = CellSizes(Index) * Me.Height
                End If
            Catch ex As Exception
                Logging.WriteToLog("There was an error setting a cell size: " & vbCrLf & "CellSize: " & Me.CellSizes(Index) & vbCrLf & ex.ToString, Logging.DiagnosticLevel.ErrorLog)
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Indexes at or above NumCells are ignored. When cell 0 is removed, the splitter taken with it
    ''' is splitter 1, because cell 0 has none.
    ''' </summary>
    Friend Sub RemoveCell(ByVal Index As Integer)
        If Index < Me.NumCells Then
            Dim CellToDelete As Control = Me.GetCell(Index)
            Dim SplitterToDelete As Control = GetSplitter(IIf(Index = 0, Index + 1, Index))
            pnlCells.Controls.Remove(CellToDelete)
            If SplitterToDelete IsNot Nothing Then
                RemoveHandler CType(SplitterToDelete, Splitter).SplitterMoved, AddressOf Splitter_SplitterMoved
                pnlCells.Controls.Remove(SplitterToDelete)
                SplitterToDelete.Dispose()
            End If
            _NumCells -= 1
            CellSizes.RemoveAt(Index)
            'Rename Remaining Cells and Splitters so that they are in succession again
            For i As Integer = Index + 1 To Me.NumCells
                Me.GetCell(i).Name = "Cell" & CStr(i - 1)
                SplitterToDelete = Me.GetSplitter(i)
                If SplitterToDelete IsNot Nothing Then SplitterToDelete.Name = "Splitter" & CStr(i - 1)
            Next
            ' The cell that becomes Cell0 was docked to an edge, so it is switched to fill the
            ' remaining space.
            If Index = 0 Then
                CellToDelete = Me.GetCell(0)
                If CellToDelete IsNot Nothing Then CellToDelete.Dock = DockStyle.Fill
            End If
            Me.ResizeAll(True)
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Detaches every splitter handler and closes and disposes every hosted panel, leaving the
    ''' empty cells in place.
    ''' </summary>
    Public Sub Close()
        For Each c As Control In pnlCells.Controls
            If c.GetType Is GetType(Splitter) Then
                RemoveHandler CType(c, Splitter).SplitterMoved, AddressOf Splitter_SplitterMoved
            End If
        Next
        For i As Integer = 0 To NumCells - 1
            Me.RemovePanel(i, True)
        Next i
    End Sub
    Private Sub CellStrip_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged

    End Sub
End Class
