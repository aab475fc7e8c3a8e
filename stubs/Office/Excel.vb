' Stand-in for Microsoft Excel driven through Microsoft.Office.Interop.Excel: a workbook keeps the
' cells it is given (values, bold, fill colour, column widths) and writes them as a SpreadsheetML
' 2003 XML workbook (.xls if the name has no extension) on SaveAs, or, when the application is
' made visible without saving, to %TEMP%/Excel/BookN.xls (named in a console line) and again
' whenever the shown workbook changes.
Imports System.IO
Imports System.Xml

Namespace Microsoft.Office.Interop.Excel

    Public Enum XlWBATemplate
        xlWBATWorksheet
    End Enum

    Public Class Application
        Public ReadOnly Property Workbooks As New Workbooks(Me)
        ''' <summary>
        ''' DisplayAlerts is stored but nothing here reads it. In Excel, setting it to False stops
        ''' prompts such as the save prompt on closing a changed workbook.
        ''' </summary>
        Public Property DisplayAlerts As Boolean = True
        Private _Visible As Boolean
        Private Pending As Boolean

        Public Property Visible As Boolean
            Get
                Return _Visible
            End Get
            Set(ByVal value As Boolean)
                _Visible = value
                If value Then
                    RemoveHandler System.Windows.Forms.Application.Idle, AddressOf ShowChanges
                    AddHandler System.Windows.Forms.Application.Idle, AddressOf ShowChanges
                    ShowWorkbooks()
                End If
            End Set
        End Property

        ''' <summary>A shown workbook was changed: it is written again when the program is idle.</summary>
        Friend Sub Changed()
            If _Visible Then Pending = True
        End Sub

        Private Sub ShowChanges(ByVal sender As Object, ByVal e As EventArgs)
            If Pending Then ShowWorkbooks()
        End Sub

        Private Sub ShowWorkbooks()
            Pending = False
            For Each book As Workbook In Workbooks
                book.Show()
            Next
        End Sub

        ''' <summary>
        ''' Quit only stops rewriting the shown workbooks; the workbooks and any files already
        ''' written stay. Excel's Quit ends the Excel application.
        ''' </summary>
        Public Sub Quit()
            _Visible = False
            RemoveHandler System.Windows.Forms.Application.Idle, AddressOf ShowChanges
        End Sub
    End Class

    Public Class ApplicationClass
        Inherits Application
    End Class

    Public Class Workbooks
        Inherits List(Of Workbook)
        Private ReadOnly App As Application

        Friend Sub New(ByVal App As Application)
            Me.App = App
        End Sub

        ''' <summary>
        ''' Template is ignored, and each new workbook gets one sheet named Sheet1. Excel uses the
        ''' template argument to decide what the new workbook holds.
        ''' </summary>
        Public Overloads Function Add(Optional ByVal Template As Object = Nothing) As Workbook
            Dim book As New Workbook(App)
            MyBase.Add(book)
            Return book
        End Function
    End Class

    Public Class Workbook
        Friend ReadOnly App As Application
        Public ReadOnly Property Sheets As New Sheets
        Private ShownPath As String

        Friend Sub New(ByVal App As Application)
            Me.App = App
            Sheets.Add(New Worksheet(Me, "Sheet1"))
        End Sub

        ''' <summary>
        ''' Close drops the workbook without writing it or asking to save, even while DisplayAlerts
        ''' is True. In that case Excel prompts about unsaved changes.
        ''' </summary>
        Public Sub Close()
            App.Workbooks.Remove(Me)
        End Sub

        Friend Sub Show()
            If ShownPath Is Nothing Then ShownPath = NextShownFile("Excel", "Book", ".xls")
            Write(ShownPath)
        End Sub

        ''' <summary>Writes every sheet as SpreadsheetML 2003, one style per bold/fill pair.</summary>
        Friend Sub Write(ByVal FileName As String)
            Const ss As String = "urn:schemas-microsoft-com:office:spreadsheet"
            Dim styles As New List(Of String)
            For Each sheet As Worksheet In Sheets
                For Each cell As Range In sheet.CellsByPlace.Values
                    If Not styles.Contains(cell.StyleKey) Then styles.Add(cell.StyleKey)
                Next
            Next
            Using xw As XmlWriter = XmlWriter.Create(FileName, New XmlWriterSettings With {.Indent = True, .Encoding = New System.Text.UTF8Encoding(False)})
                xw.WriteStartDocument()
                xw.WriteProcessingInstruction("mso-application", "progid=""Excel.Sheet""")
                xw.WriteStartElement("Workbook", ss)
                xw.WriteAttributeString("xmlns", "ss", Nothing, ss)
                xw.WriteStartElement("Styles", ss)
                For i As Integer = 0 To styles.Count - 1
                    Dim parts As String() = styles(i).Split("|"c)
                    xw.WriteStartElement("Style", ss)
                    xw.WriteAttributeString("ID", ss, "s" & i)
                    If parts(0) = "True" Then
                        xw.WriteStartElement("Font", ss)
                        xw.WriteAttributeString("Bold", ss, "1")
                        xw.WriteEndElement()
                    End If
                    If parts(1) <> "" Then
                        xw.WriteStartElement("Interior", ss)
                        xw.WriteAttributeString("Color", ss, parts(1))
                        xw.WriteAttributeString("Pattern", ss, "Solid")
                        xw.WriteEndElement()
                    End If
                    xw.WriteEndElement()
                Next
                xw.WriteEndElement()
                WriteNames(xw, ss)
                For Each sheet As Worksheet In Sheets
                    xw.WriteStartElement("Worksheet", ss)
                    xw.WriteAttributeString("Name", ss, sheet.Name)
                    xw.WriteStartElement("Table", ss)
                    For Each col As KeyValuePair(Of Integer, Double) In sheet.ColumnWidths.OrderBy(Function(c) c.Key)
                        xw.WriteStartElement("Column", ss)
                        xw.WriteAttributeString("Index", ss, col.Key.ToString())
                        ' Excel widths count characters; SpreadsheetML wants points.
                        xw.WriteAttributeString("Width", ss, (col.Value * 5.25 + 3.75).ToString("0.##", Globalization.CultureInfo.InvariantCulture))
                        xw.WriteEndElement()
                    Next
                    For Each row In sheet.CellsByPlace.Values.GroupBy(Function(c) c.Row).OrderBy(Function(r) r.Key)
                        xw.WriteStartElement("Row", ss)
                        xw.WriteAttributeString("Index", ss, row.Key.ToString())
                        For Each cell As Range In row.OrderBy(Function(c) c.Column)
                            xw.WriteStartElement("Cell", ss)
                            xw.WriteAttributeString("Index", ss, cell.Column.ToString())
                            xw.WriteAttributeString("StyleID", ss, "s" & styles.IndexOf(cell.StyleKey))
                            If cell.Value IsNot Nothing Then
                                Dim isNumber As Boolean = TypeOf cell.Value Is Double OrElse TypeOf cell.Value Is Integer OrElse TypeOf cell.Value Is Long OrElse TypeOf cell.Value Is Decimal OrElse TypeOf cell.Value Is Single
                                xw.WriteStartElement("Data", ss)
                                xw.WriteAttributeString("Type", ss, If(isNumber, "Number", "String"))
                                xw.WriteString(If(isNumber, CDbl(cell.Value).ToString("R", Globalization.CultureInfo.InvariantCulture), cell.Value.ToString()))
                                xw.WriteEndElement()
                            End If
                            xw.WriteEndElement()
                        Next
                        xw.WriteEndElement()
                    Next
                    xw.WriteEndElement()
                    xw.WriteEndElement()
                Next
                xw.WriteEndElement()
            End Using
        End Sub
    End Class

    ''' <summary>The workbook's sheets, counted from 1 as in Excel.</summary>
    Public Class Sheets
        Inherits List(Of Worksheet)

        ''' <summary>
        ''' Only a number picks a sheet here, and 0 or a number past the end throws
        ''' ArgumentOutOfRangeException from the list. Excel's Sheets also accepts a sheet name.
        ''' </summary>
        Default Public Shadows ReadOnly Property Item(ByVal Index As Integer) As Worksheet
            Get
                Return MyBase.Item(Index - 1)
            End Get
        End Property
    End Class

    Public Class Worksheet
        Private _Name As String
        Friend ReadOnly Workbook As Workbook
        Friend ReadOnly CellsByPlace As New Dictionary(Of Long, Range)
        Friend ReadOnly ColumnWidths As New Dictionary(Of Integer, Double)
        ''' <summary>The whole sheet; Cells(row, column) gives one cell.</summary>
        Public ReadOnly Property Cells As Range

        Friend Sub New(ByVal Workbook As Workbook, ByVal Name As String)
            Me.Workbook = Workbook
            _Name = Name
            ' Cells is itself a range at row 1, column 1 that is never stored in CellsByPlace.
            ' Setting its own Value, Font or Interior therefore writes nothing to the file, while
            ' in Excel those settings apply to every cell of the sheet.
            Cells = New Range(Me, 1, 1)
        End Sub

        Public Property Name As String
            Get
                Return _Name
            End Get
            Set(ByVal value As String)
                ' Any name is accepted here. Excel refuses sheet names longer than 31 characters
                ' or containing characters such as / \ ? * [ or ].
                _Name = value
                Workbook.App.Changed()
            End Set
        End Property

        ''' <summary>Saves the workbook; ".xls" is added to a name without an extension.</summary>
        Public Sub SaveAs(ByVal Filename As String)
            If Path.GetExtension(Filename) = "" Then Filename &= ".xls"
            Workbook.Write(Path.GetFullPath(Filename))
        End Sub
    End Class

    Public Class Range
        Private ReadOnly Sheet As Worksheet
        Friend ReadOnly Row As Integer, Column As Integer
        Private _Value As Object
        Public ReadOnly Property Font As Font
        Public ReadOnly Property Interior As Interior

        Friend Sub New(ByVal Sheet As Worksheet, ByVal Row As Integer, ByVal Column As Integer)
            Me.Sheet = Sheet
            Me.Row = Row
            Me.Column = Column
            Font = New Font(Me)
            Interior = New Interior(Me)
        End Sub

        ''' <summary>The cell at Row, Column counted from this range's top left cell.</summary>
        Default Public ReadOnly Property Item(ByVal Row As Integer, ByVal Column As Integer) As Range
            Get
                ' No bounds are checked. A row or column of 0 or below, or one past Excel's
                ' 1048576 rows and 16384 columns, still makes a cell here, where Excel raises an
                ' error.
                Dim r As Integer = Me.Row + Row - 1, c As Integer = Me.Column + Column - 1
                Dim key As Long = CLng(r) << 20 Or c
                If Not Sheet.CellsByPlace.ContainsKey(key) Then Sheet.CellsByPlace(key) = New Range(Sheet, r, c)
                Return Sheet.CellsByPlace(key)
            End Get
        End Property

        Public Property Value As Object
            Get
                Return _Value
            End Get
            Set(ByVal value As Object)
                ' As in Excel, a leading apostrophe only marks the entry as text.
                If TypeOf value Is String AndAlso CStr(value).StartsWith("'") Then value = CStr(value).Substring(1)
                ' A string that looks like a number, such as "12", stays text and is written with
                ' Type String. Excel turns such an assignment into the number 12.
                _Value = value
                Changed()
            End Set
        End Property

        ''' <summary>Sets the width of the whole column, in characters.</summary>
        Public WriteOnly Property ColumnWidth As Double
            Set(ByVal value As Double)
                ' ColumnWidth can only be set here; in Excel it can also be read back.
                Sheet.ColumnWidths(Column) = value
                Changed()
            End Set
        End Property

        Friend ReadOnly Property StyleKey As String
            Get
                Dim fill As String = ""
                If Interior.Color IsNot Nothing Then
                    Dim ole As Integer = CInt(Interior.Color)
                    fill = String.Format("#{0:X2}{1:X2}{2:X2}", ole And &HFF, (ole >> 8) And &HFF, (ole >> 16) And &HFF)
                End If
                Return Font.Bold & "|" & fill
            End Get
        End Property

        Friend Sub Changed()
            Sheet.Workbook.App.Changed()
        End Sub
    End Class

    ''' <summary>A part of a cell's format; setting it marks the workbook changed.</summary>
    Public MustInherit Class CellFormat
        Protected ReadOnly Cell As Range

        Friend Sub New(ByVal Cell As Range)
            Me.Cell = Cell
        End Sub
    End Class

    Public Class Font
        Inherits CellFormat
        Private _Bold As Boolean

        Friend Sub New(ByVal Cell As Range)
            MyBase.New(Cell)
        End Sub

        Public Property Bold As Boolean
            Get
                Return _Bold
            End Get
            Set(ByVal value As Boolean)
                _Bold = value
                Cell.Changed()
            End Set
        End Property
    End Class

    Public Class Interior
        Inherits CellFormat
        Private _Color As Object

        Friend Sub New(ByVal Cell As Range)
            MyBase.New(Cell)
        End Sub

        ''' <summary>An OLE colour number (red in the low byte).</summary>
        Public Property Color As Object
            Get
                Return _Color
            End Get
            Set(ByVal value As Object)
                _Color = value
                Cell.Changed()
            End Set
        End Property
    End Class

End Namespace
