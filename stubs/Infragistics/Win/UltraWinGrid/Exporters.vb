' Stand-in for the grid exporters of Infragistics.Win.UltraWinGrid: DocumentExport puts the grid's
' shown rows as a table into a report section; ExcelExport writes them to a SpreadsheetML (Excel 2003
' XML) workbook under the file name asked for.
Imports System.ComponentModel
Imports System.Xml
Imports Infragistics.Documents.Report

Namespace Infragistics.Win.UltraWinGrid.DocumentExport

    Public Enum AutoSize
        None
        FitTotable
    End Enum

    Public Class DocumentExportInitializeRowEventArgs
        Inherits EventArgs
        Public Sub New(ByVal row As UltraGridRow)
            Me.Row = row
        End Sub
        Public ReadOnly Property Row As UltraGridRow
    End Class

    Public Class UltraGridDocumentExporter
        Inherits Component

        ''' <summary>
        ''' AutoSize and TargetPaperSize are only stored in this stub, and Export ignores both and
        ''' always scales the widths to the section; the library uses them to size the exported
        ''' table and page.
        ''' </summary>
        Public Property AutoSize As AutoSize
        Public Property TargetPaperSize As PageSize

        ''' <summary>Raised for each exported row; its Appearance (BackColor, BorderColor) is used for the line.</summary>
        Public Event InitializeRow As EventHandler(Of DocumentExportInitializeRowEventArgs)

        ''' <summary>
        ''' Adds the column headers, then each shown line (group-by rows, data rows, the totals),
        ''' with the columns' widths scaled to the section's width.
        ''' </summary>
        Public Sub Export(ByVal grid As UltraGrid, ByVal section As Section.ISection)
            ' This cast throws InvalidCastException for any section that is not a SectionContent,
            ' whereas the library's exporter accepts any ISection.
            Dim target = DirectCast(section, SectionContent)
            Dim columns = grid.DisplayLayout.Bands(0).VisibleColumns()
            If columns.Count = 0 Then Return
            Dim widths = columns.Select(Function(c) CSng(Math.Max(1, c.Width))).ToArray()
            target.AddTableRow(widths, columns.Select(Function(c) c.Header.Caption).ToArray(), True, Color.Gainsboro, Color.Gray)
            For Each line In grid.BuildLines(False)
                Dim back = Color.Empty, border = Color.LightGray
                If line.Row IsNot Nothing Then
                    line.Row.Appearance.BackColor = Color.Empty
                    line.Row.Appearance.BorderColor = Color.Empty
                    RaiseEvent InitializeRow(Me, New DocumentExportInitializeRowEventArgs(line.Row))
                    back = line.Row.Appearance.BackColor
                    If Not line.Row.Appearance.BorderColor.IsEmpty Then border = line.Row.Appearance.BorderColor
                End If
                Dim texts = line.Texts.ToArray()
                If texts.Length > 0 AndAlso line.Depth > 0 Then texts(0) = New String(" "c, 4 * line.Depth) & texts(0)
                Dim strong = line.Kind <> LineKind.Data
                If line.Kind = LineKind.GroupBy Then
                    target.AddTableRow(New Single() {1}, texts, True, If(back.IsEmpty, Color.WhiteSmoke, back), border)
                Else
                    target.AddTableRow(widths, texts, strong, If(strong AndAlso back.IsEmpty, Color.WhiteSmoke, back), border)
                End If
            Next
        End Sub
    End Class

End Namespace

Namespace Infragistics.Win.UltraWinGrid.ExcelExport

    Public Class UltraGridExcelExporter
        Inherits Component

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        ''' <summary>
        ''' Only stored here, and the XML written by this stub applies no palette; the library uses
        ''' it for the workbook's colours.
        ''' </summary>
        Public Property DefaultWorkbookPaletteMode As Infragistics.Excel.WorkbookPaletteMode

        ''' <summary>
        ''' Writes the headers and the shown lines (group-by rows, child rows under their parent,
        ''' totals) to one worksheet; numbers are written as numbers.
        ''' </summary>
        Public Sub Export(ByVal grid As UltraGrid, ByVal fileName As String)
            ' The library's Export is a function that returns the Workbook it built, but this stub
            ' returns nothing and builds no Workbook object.
            Dim settings As New XmlWriterSettings With {.Indent = True}
            Using w = XmlWriter.Create(fileName, settings)
                w.WriteProcessingInstruction("mso-application", "progid=""Excel.Sheet""")
                w.WriteStartElement("Workbook", Ns)
                w.WriteAttributeString("xmlns", "ss", Nothing, Ns)
                w.WriteStartElement("Styles", Ns)
                w.WriteStartElement("Style", Ns)
                w.WriteAttributeString("ss", "ID", Ns, "Bold")
                w.WriteStartElement("Font", Ns)
                w.WriteAttributeString("ss", "Bold", Ns, "1")
                w.WriteEndElement()
                w.WriteEndElement()
                w.WriteEndElement()
                w.WriteStartElement("Worksheet", Ns)
                w.WriteAttributeString("ss", "Name", Ns, "Sheet1")
                w.WriteStartElement("Table", Ns)
                For Each c In grid.DisplayLayout.Bands(0).VisibleColumns()
                    w.WriteStartElement("Column", Ns)
                    w.WriteAttributeString("ss", "Width", Ns, CInt(c.Width * 0.75).ToString())
                    w.WriteEndElement()
                Next
                WriteRow(w, grid.DisplayLayout.Bands(0).VisibleColumns().Select(Function(c) CObj(c.Header.Caption)).ToList(), 0, True)
                For Each line In grid.BuildLines(False)
                    Dim values As New List(Of Object)
                    For i As Integer = 0 To line.Texts.Count - 1
                        Dim value As Object = line.Texts(i)
                        If line.Kind = LineKind.Data AndAlso i < line.Columns.Count AndAlso UltraGridBand.IsNumber(line.Row.Cells(line.Columns(i)).Value) AndAlso
                           String.IsNullOrEmpty(line.Columns(i).Format) Then value = line.Row.Cells(line.Columns(i)).Value
                        values.Add(value)
                    Next
                    WriteRow(w, values, line.Depth, line.Kind <> LineKind.Data)
                Next
                w.WriteEndElement()
                w.WriteEndElement()
                w.WriteEndElement()
            End Using
        End Sub

        Private Const Ns As String = "urn:schemas-microsoft-com:office:spreadsheet"

        Private Shared Sub WriteRow(ByVal w As XmlWriter, ByVal values As List(Of Object), ByVal indent As Integer, ByVal bold As Boolean)
            w.WriteStartElement("Row", Ns)
            For i As Integer = 0 To values.Count - 1
                w.WriteStartElement("Cell", Ns)
                If i = 0 AndAlso indent > 0 Then w.WriteAttributeString("ss", "Index", Ns, (indent + 1).ToString())
                If bold Then w.WriteAttributeString("ss", "StyleID", Ns, "Bold")
                w.WriteStartElement("Data", Ns)
                Dim number = UltraGridBand.IsNumber(values(i))
                w.WriteAttributeString("ss", "Type", Ns, If(number, "Number", "String"))
                w.WriteString(If(number, Convert.ToString(values(i), Globalization.CultureInfo.InvariantCulture), Convert.ToString(values(i))))
                w.WriteEndElement()
                w.WriteEndElement()
            Next
            w.WriteEndElement()
        End Sub
    End Class

End Namespace

Namespace Infragistics.Excel

    Public Enum WorkbookPaletteMode
        CustomPalette
        StandardPalette
    End Enum

End Namespace
