' Shows a chosen list of KPIs side by side in a grid, and pairs right-click action names with
' their handlers. On load, InnerDeserialize rebuilds the KPI list by matching saved names against
' the component's KPIs and also reads a saved sort column and direction. RefreshDisplay calls
' every listed KPI's handler and pivots the keyed results into a DataTable: one row per returned
' key and one Decimal column per KPI. It then binds the table and reapplies the saved sort.
' SortColumn and SortDirection are shared state: deserialization and grid sort changes write them,
' and RefreshDisplay reads them.
Imports System.Xml

''' <summary>
''' Pairs a display name with the delegate to run for it; both are set only in the constructor.
''' </summary>
Public Class RightClickAction
    Private _Name As String
    Private _handler As RightClickActionEventHandler

    Sub New(ByVal Name As String, ByVal Handler As RightClickActionEventHandler)
        _Name = Name
        _handler = Handler
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return _Name
        End Get
    End Property

    Public ReadOnly Property Handler() As RightClickActionEventHandler
        Get
            Return _handler
        End Get
    End Property

    ''' <summary>
    ''' Carries the action name and the selected objects exactly as the caller passed them.
    ''' </summary>
    Public Class RightClickActionEventArgs
        Inherits EventArgs

        Private _Name As String
        Private _SelectedObjects As ICollection

        Public Sub New(ByVal Name As String, ByVal SelectedObjects As ICollection)
            _Name = Name
            _SelectedObjects = SelectedObjects
        End Sub

        Public ReadOnly Property SelectedObjects() As ICollection
            Get
                Return _SelectedObjects
            End Get
        End Property

        Public ReadOnly Property Name() As String
            Get
                Return _Name
            End Get
        End Property

    End Class

    Public Delegate Sub RightClickActionEventHandler(ByVal sender As Object, ByVal e As RightClickActionEventArgs)

End Class

Public Class UltraKPIControl
    Inherits WelvoVia.BaseDisplayStyle

    ''' <summary>
    ''' KPIs shown as grid columns, in list order; InnerDeserialize appends to it, and
    ''' InnerSerialize and RefreshDisplay read it.
    ''' </summary>
    Private _KPIs As New List(Of WelvoVia.KPI)
    Private _FirstColumnWidth As Integer
    ''' <summary>
    ''' Holds a header caption; SortDirection holds the SortIndicator text, which RefreshDisplay
    ''' compares with "Descending".
    ''' </summary>
    Private SortColumn As String
    Private SortDirection As String

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Overrides ReadOnly Property StyleType() As String
        Get
            Return "KPI"
        End Get
    End Property

    Public Overrides ReadOnly Property StyleName() As String
        Get
            Return "KPIControl"
        End Get
    End Property

    ''' <summary>
    ''' Builds and loads a new properties control on every read of this property.
    ''' </summary>
    Public Overrides ReadOnly Property PropertiesControl() As System.Windows.Forms.Control
        Get
            Dim ctrl As New KPIPropertiesControl(Me, Component)
            ctrl.LoadItems()
            Return ctrl
        End Get
    End Property

    Public Property KPIs() As List(Of WelvoVia.KPI)
        Get
            Return _KPIs
        End Get
        Set(ByVal value As List(Of WelvoVia.KPI))
            _KPIs = value

        End Set
    End Property

    Public Property FirstColumnWidth() As Integer
        Get
            ' An Integer compared with Nothing is compared with zero, so a width of 0 or an unset
            ' width reads as 100.
            If _FirstColumnWidth = Nothing Then
                _FirstColumnWidth = 100
            End If
            Return _FirstColumnWidth
        End Get
        Set(ByVal value As Integer)
            _FirstColumnWidth = value
        End Set
    End Property


    Public Overrides Function IsDisplayStyleAllowed(ByVal Panel As WelvoVia.BasePanel) As Boolean
        ' Allowed only when the panel has a component with at least one KPI.
        If Panel.Component IsNot Nothing AndAlso Panel.Component.KPIs IsNot Nothing Then
            If Panel.Component.KPIs.Count > 0 Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    Protected Overrides Sub InnerSerialize(ByRef xw As System.Xml.XmlWriter)
        MyBase.InnerSerialize(xw)
        xw.WriteStartElement("KPI")
        ' The sort attributes must be written before any child element opens; Exit For keeps only
        ' the first sorted column, and nothing is written when no column is sorted.
        For Each gc As Infragistics.Win.UltraWinGrid.UltraGridColumn In grdList.DisplayLayout.Bands(0).SortedColumns
            xw.WriteAttributeString("SortColumn", gc.Header.Caption)
            xw.WriteAttributeString("SortOrder", gc.SortIndicator.ToString)
            Exit For
        Next
        For Each KPI As WelvoVia.KPI In Me.KPIs
            xw.WriteStartElement("KPIItem")
            xw.WriteAttributeString("Name", KPI.Name)
            xw.WriteAttributeString("Width", KPI.ColumnWidth)
            xw.WriteEndElement()
        Next
        xw.WriteEndElement()
    End Sub

    Protected Overrides Sub InnerDeserialize(ByVal reader As System.Xml.XmlReader)
        MyBase.InnerDeserialize(reader)
        ' Works only when the reader sits on the start of the KPI element; otherwise the sort
        ' state and the list stay unchanged.
        If reader.NodeType <> XmlNodeType.Element OrElse reader.LocalName <> "KPI" Then Exit Sub
        SortColumn = reader.Item("SortColumn")
        SortDirection = reader.Item("SortOrder")

        Logging.WriteBeginDeserializationLoopToLog()
        Do
            reader.Read()
            Logging.WriteReaderToLog(reader)
            If reader.NodeType = XmlNodeType.Element Then
                Logging.WriteBeginElementToLog(reader)
                Select Case reader.LocalName
                    Case "KPIItem"
                        Dim KPIName As String = reader.Item("Name")
                        Dim Column As String = reader.Item("Width")
                        ' Each saved name is matched against the component's KPIs, and a name with
                        ' no match is dropped. Every match is appended without clearing the list.
                        ' The saved width is applied only when it is numeric.
                        If Me.Component IsNot Nothing AndAlso Me.Component.KPIs IsNot Nothing Then
                            For Each KPI As WelvoVia.KPI In Me.Component.KPIs
                                If KPIName = KPI.Name Then
                                    If IsNumeric(Column) Then
                                        KPI.ColumnWidth = Column
                                    End If
                                    Me.KPIs.Add(KPI)
                                End If
                            Next
                        End If
                End Select
                Logging.WriteEndElementToLog(reader)
            End If
            ' Keeps reading through other elements. The loop ends on an end tag or an empty
            ' element named KPI or DisplayStyle.
            If reader.NodeType <> XmlNodeType.EndElement AndAlso Not reader.IsEmptyElement Then
                ' Nothing
            ElseIf reader.LocalName = "KPI" OrElse reader.LocalName = "DisplayStyle" Then
                Exit Do
            End If
        Loop
        Logging.WriteEndDeserializationLoopToLog()

    End Sub

    Public Overloads Overrides Sub RefreshDisplay(ByVal Components As System.Collections.ICollection)
        MyBase.RefreshDisplay(Components)
        ' Only ObjectDisposedException is caught, and it leaves the grid as it was; any other
        ' exception reaches the caller.
        Try
            If Not Components Is Nothing Then
                Dim FirstColumnWidth As Integer = Me.FirstColumnWidth
                Me.FirstColumnWidth = FirstColumnWidth
                Dim dt As New DataTable
                dt.Columns.Add("Name", GetType(System.String))

                ' Maps each returned key to its per-KPI values. Example: KPI A returns {North:5}
                ' and KPI B returns {North:3, South:7}. This gives the rows North{A:5, B:3} and
                ' South{B:7}; South's A cell stays DBNull.
                Dim RowsDictionary As New Dictionary(Of String, Dictionary(Of String, String))
                For Each KPI As WelvoVia.KPI In Me.KPIs
                    dt.Columns.Add(KPI.Name, GetType(Decimal))
                    ' The handler gets no sender and only the KPI's name. A KPI whose name is
                    ' already a column would make the column add fail.
                    Dim kpirs As KPI.KPIReturnSet = KPI.Handler.Invoke(Nothing, New KPI.KPIEventHandlerEventArgs(KPI.Name, Nothing, Nothing))
                    For Each KPIReturnValue As String In kpirs.KPIValue.Keys
                        If Not RowsDictionary.ContainsKey(KPIReturnValue) Then
                            Dim dict As New Dictionary(Of String, String)
                            ' Placeholder only; the value is overwritten a few lines below.
                            dict.Add(KPI.Name, 0)
                            RowsDictionary.Add(KPIReturnValue, dict)
                        Else
                            If Not RowsDictionary(KPIReturnValue).ContainsKey(KPI.Name) Then
                                RowsDictionary(KPIReturnValue).Add(KPI.Name, 0)
                            End If
                        End If
                        RowsDictionary(KPIReturnValue)(KPI.Name) = kpirs.KPIValue(KPIReturnValue)
                    Next
                Next

                For Each s As String In RowsDictionary.Keys
                    Dim lvi As New ListViewItem(s)
                    Dim dr As DataRow = dt.NewRow
                    dr(0) = s
                    For Each k As String In RowsDictionary(s).Keys
                        Dim values As String = RowsDictionary(s)(k)
                        ' Empty strings become "0" so the Decimal column can accept the cell.
                        If values = "" Then
                            values = 0
                        End If
                        dr(k) = values
                        lvi.SubItems.Add(values)
                    Next
                    dt.Rows.Add(dr)
                Next
                grdList.DataSource = dt
                ' Reapplies the saved sort by caption. It sorts descending only when SortDirection
                ' is exactly "Descending", and ascending otherwise.
                For Each Col As Infragistics.Win.UltraWinGrid.UltraGridColumn In Me.grdList.DisplayLayout.Bands(0).Columns
                    If Col.Header.Caption = SortColumn Then
                        Me.grdList.DisplayLayout.Bands(0).SortedColumns.Add(Col, SortDirection = "Descending", False)
                    End If
                Next
            End If
        Catch ex As ObjectDisposedException
            'do nothing...error in practically impossible conditions
        End Try
    End Sub

    ''' <summary>
    ''' Adds the export button each time the control gets a parent panel; Close removes it with the
    ''' same key and handler.
    ''' </summary>
    Private Sub KPIControl_ParentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ParentChanged
        If Me.ParentPanel IsNot Nothing Then
            Me.ParentPanel.AddButtonToHeader("ExportToExcel", "Export To Excel", My.Resources.ExcelExport, AddressOf ExportToExcel_Click)
        End If
    End Sub

    Private Sub ExportToExcel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Public Overrides Sub Close()
        MyBase.Close()
        ' Runs after the base Close, so the header button is removed only if ParentPanel is still
        ' set.
        If Me.ParentPanel IsNot Nothing Then
            Me.ParentPanel.RemoveHeaderButton("ExportToExcel", AddressOf ExportToExcel_Click)
        End If
    End Sub

    Private Sub grdList_AfterSortChange(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinGrid.BandEventArgs) Handles grdList.AfterSortChange
        ' With several sorted columns, the last one in SortedColumns wins here, whereas
        ' InnerSerialize saves the first.
        For Each Col As Infragistics.Win.UltraWinGrid.UltraGridColumn In Me.grdList.DisplayLayout.Bands(0).SortedColumns
            SortColumn = Col.Header.Caption
            SortDirection = Col.SortIndicator.ToString
        Next
    End Sub
End Class
