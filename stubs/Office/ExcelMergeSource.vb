' Stand-in for the Excel members the Designer's Word merge uses to write its data source: adding a
' worksheet, a named range over cells (written in the workbook's Names), a cell's number format,
' and SaveAs with Excel's long argument list; the workbook is written as SpreadsheetML as
' Worksheet.SaveAs does. Hwnd and Version are fixed values (there is no Excel window).
Namespace Microsoft.Office.Interop.Excel

    Public Enum XlFileFormat
        xlWorkbookNormal = -4143
        xlExcel8 = 56
    End Enum

    Public Enum XlSaveAsAccessMode
        xlNoChange = 1
        xlShared = 2
        xlExclusive = 3
    End Enum

    Partial Public Class Application
        Public ReadOnly Property Hwnd As Integer = 0
        Public ReadOnly Property Version As String = "14.0"
    End Class

    ''' <summary>The workbook's sheets as Worksheets: counted from 1, Add makes a new one.</summary>
    Public Class WorksheetsCollection
        Private ReadOnly Book As Workbook

        Friend Sub New(ByVal Book As Workbook)
            Me.Book = Book
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Integer) As Worksheet
            Get
                Return Book.Sheets(Index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Book.Sheets.Count
            End Get
        End Property

        Public Function Add() As Worksheet
            Dim sheet As New Worksheet(Book, "Sheet" & (Book.Sheets.Count + 1))
            Book.Sheets.Insert(0, sheet)
            Return sheet
        End Function
    End Class

    Partial Public Class Workbook
        ''' <summary>The workbook's named ranges: name and the cells it refers to (=Sheet!R1C1:R2C2).</summary>
        Friend ReadOnly Names As New Dictionary(Of String, String)

        Friend Sub WriteNames(ByVal xw As Xml.XmlWriter, ByVal ss As String)
            If Names.Count = 0 Then Return
            xw.WriteStartElement("Names", ss)
            For Each n As KeyValuePair(Of String, String) In Names
                xw.WriteStartElement("NamedRange", ss)
                xw.WriteAttributeString("Name", ss, n.Key)
                xw.WriteAttributeString("RefersTo", ss, n.Value)
                xw.WriteEndElement()
            Next
            xw.WriteEndElement()
        End Sub

        Public ReadOnly Property Worksheets As WorksheetsCollection
            Get
                Return New WorksheetsCollection(Me)
            End Get
        End Property

        Public Sub Close(ByVal SaveChanges As Object)
            Close()
        End Sub

        Public Sub SaveAs(ByVal Filename As Object, Optional ByVal FileFormat As Object = Nothing, Optional ByVal Password As Object = Nothing,
                          Optional ByVal WriteResPassword As Object = Nothing, Optional ByVal ReadOnlyRecommended As Object = Nothing,
                          Optional ByVal CreateBackup As Object = Nothing, Optional ByVal AccessMode As XlSaveAsAccessMode = XlSaveAsAccessMode.xlNoChange,
                          Optional ByVal ConflictResolution As Object = Nothing, Optional ByVal AddToMru As Object = Nothing,
                          Optional ByVal TextCodepage As Object = Nothing, Optional ByVal TextVisualLayout As Object = Nothing, Optional ByVal Local As Object = Nothing)
            Dim name As String = CStr(Filename)
            If IO.Path.GetExtension(name) = "" Then name &= ".xls"
            Write(IO.Path.GetFullPath(name))
        End Sub
    End Class

    Partial Public Class Worksheet
        ''' <summary>The block of cells between two corner cells.</summary>
        Public Function Range(ByVal Cell1 As Object, ByVal Cell2 As Object) As Range
            Dim a As Range = CType(Cell1, Range), b As Range = CType(Cell2, Range)
            Return New Range(Me, a.Row, a.Column) With {.LastRow = b.Row, .LastColumn = b.Column}
        End Function
    End Class

    Partial Public Class Range
        Friend LastRow As Integer, LastColumn As Integer
        Private _Name As Object
        ''' <summary>The range's name in the workbook.</summary>
        Public Property Name As Object
            Get
                Return _Name
            End Get
            Set(ByVal value As Object)
                _Name = value
                Sheet.Workbook.Names(CStr(value)) = String.Format("={0}!R{1}C{2}:R{3}C{4}", Sheet.Name, Row, Column, Math.Max(Row, LastRow), Math.Max(Column, LastColumn))
            End Set
        End Property
        Public Property NumberFormat As Object
    End Class

End Namespace
