' Stand-in for Microsoft Word driven through Microsoft.Office.Interop.Word: a document is its text
' with the fields, merge fields and tables placed in it; Documents.Open reads and SaveAs writes it
' as a plain XML file a person can read (<Document><Text> a page, <Field>, <MergeField>, <Table>). When
' Word is made visible its open documents are written to %TEMP%/Word/DocumentN.xml (named in a
' console line). Mail merge reads its data source (a SpreadsheetML workbook, the named range or
' sheet of its SELECT) and merges each record into a new document, or to e-mail through the
' Outlook stand-in (one mail a record).
Imports System.IO
Imports System.Xml

Namespace Microsoft.Office.Interop.Word

    Public Enum WdFieldType
        wdFieldEmpty = -1
        wdFieldMergeField = 59
        wdFieldDocVariable = 64
    End Enum

    Public Enum WdMailMergeMainDocType
        wdNotAMergeDocument = -1
        wdFormLetters = 0
        wdEMail = 4
    End Enum

    Public Enum WdMailMergeDestination
        wdSendToNewDocument = 0
        wdSendToEmail = 2
    End Enum

    Public Class Application
        Public ReadOnly Property Documents As New Documents(Me)
        Public ReadOnly Property NormalTemplate As New Template
        Public ReadOnly Property Version As String = "14.0"
        ''' <summary>The Word programs running (Windows' running-object table), for the user's hand in tests.</summary>
        Friend Shared ReadOnly Running As New List(Of Application)
        ''' <summary>The document made last (by Documents.Add or a merge) or opened.</summary>
        Public Property ActiveDocument As Document
        Private _Visible As Boolean

        Public Event DocumentBeforeClose(ByVal Doc As Document, ByRef Cancel As Boolean)
        Public Event DocumentBeforePrint(ByVal Doc As Document, ByRef Cancel As Boolean)

        ''' <summary>Showing Word writes its open documents where a person can read them.</summary>
        Public Property Visible As Boolean
            Get
                Return _Visible
            End Get
            Set(ByVal value As Boolean)
                _Visible = value
                If value Then
                    For Each doc As Document In Documents
                        doc.Show()
                    Next
                End If
            End Set
        End Property

        Public Sub New()
            Running.Add(Me)
        End Sub

        Friend Function BeforeClose(ByVal Doc As Document) As Boolean
            Dim cancel As Boolean
            RaiseEvent DocumentBeforeClose(Doc, cancel)
            Return cancel
        End Function

        Friend Function BeforePrint(ByVal Doc As Document) As Boolean
            Dim cancel As Boolean
            RaiseEvent DocumentBeforePrint(Doc, cancel)
            Return cancel
        End Function

        Public Sub Quit(Optional ByVal SaveChanges As Object = Nothing)
            ' SaveChanges is ignored, and the documents are dropped without raising
            ' DocumentBeforeClose, whereas Word saves or prompts according to SaveChanges when it
            ' quits.
            Documents.Clear()
            _Visible = False
            Running.Remove(Me)
        End Sub
    End Class

    Public Class Template
        Public Property Saved As Boolean
    End Class

    Public Class Documents
        Inherits List(Of Document)
        Private ReadOnly App As Application

        Friend Sub New(ByVal App As Application)
            Me.App = App
        End Sub

        Public Overloads Function Add() As Document
            Dim doc As New Document(App)
            MyBase.Add(doc)
            App.ActiveDocument = doc
            If App.Visible Then doc.Show()
            Return doc
        End Function

        Public Function Open(ByVal FileName As Object) As Document
            Dim doc As Document = Add()
            doc.Load(CStr(FileName))
            Return doc
        End Function
    End Class

    Public Interface _Document
        ReadOnly Property MailMerge As MailMerge
    End Interface

    ''' <summary>A document: its text and what is placed in it, each at a character range.</summary>
    Public Class Document
        Implements _Document

        Public ReadOnly Property Application As Application
        Public ReadOnly Property Fields As New List(Of Field)
        Public ReadOnly Property Tables As New List(Of Table)
        Public ReadOnly Property MailMerge As MailMerge Implements _Document.MailMerge
        Public ReadOnly Property ActiveWindow As Window
        Friend Text As String = ""

        Friend Sub New(ByVal App As Application)
            Application = App
            MailMerge = New MailMerge(Me)
            ActiveWindow = New Window(Me)
        End Sub

        Public Function Range(Optional ByVal Start As Object = Nothing, Optional ByVal [End] As Object = Nothing) As Range
            Return New Range(Me, If(Start Is Nothing, 0, CInt(Start)), If([End] Is Nothing, Text.Length, CInt([End])))
        End Function

        Private ShownPath As String

        Friend Sub Show()
            If ShownPath Is Nothing Then ShownPath = NextShownFile("Word", "Document", ".xml")
            Write(ShownPath)
        End Sub

        ''' <summary>Saves the document; a name without an extension gets the stand-in's own, ".xml".</summary>
        Public Sub SaveAs(ByVal FileName As Object)
            Dim name As String = CStr(FileName)
            If Path.GetExtension(name) = "" Then name &= ".xml"
            Write(name)
        End Sub

        ''' <summary>Prints the document: Word's DocumentBeforePrint runs first and may cancel it; the print is the shown file.</summary>
        Public Sub PrintOut()
            If Not Application.BeforePrint(Me) Then Show()
        End Sub

        Private Sub Write(ByVal FileName As String)
            Using w As XmlWriter = XmlWriter.Create(CStr(FileName), New XmlWriterSettings With {.Indent = True})
                w.WriteStartElement("Document")
                ' One <Text> a page (a page break is ChrW(12), which XML cannot hold).
                For Each page As String In Text.Split(ChrW(12))
                    w.WriteElementString("Text", page)
                Next
                For Each f As Field In Fields
                    w.WriteStartElement("Field")
                    w.WriteAttributeString("Type", CInt(f.Type).ToString)
                    w.WriteAttributeString("Code", f.Code.Text)
                    w.WriteAttributeString("Result", f.Result.Text)
                    w.WriteEndElement()
                Next
                For Each f As MailMergeField In MailMerge.Fields
                    w.WriteStartElement("MergeField")
                    w.WriteAttributeString("Name", f.Name)
                    w.WriteAttributeString("At", f.Code.Start.ToString)
                    w.WriteEndElement()
                Next
                For Each t As Table In Tables
                    w.WriteStartElement("Table")
                    For Each row As List(Of Cell) In t.Cells
                        w.WriteStartElement("Row")
                        For Each c As Cell In row
                            w.WriteElementString("Cell", c.Range.Text)
                        Next
                        w.WriteEndElement()
                    Next
                    w.WriteEndElement()
                Next
                w.WriteEndElement()
            End Using
        End Sub

        Friend Sub Load(ByVal FileName As String)
            Dim x As New XmlDocument
            x.Load(FileName)
            Text = String.Join(ChrW(12), x.DocumentElement.SelectNodes("Text").Cast(Of XmlNode).Select(Function(n) n.InnerText))
            For Each e As XmlElement In x.DocumentElement.SelectNodes("Field")
                Fields.Add(New Field(Me, CType(CInt(e.GetAttribute("Type")), WdFieldType), e.GetAttribute("Code"), e.GetAttribute("Result")))
            Next
            For Each e As XmlElement In x.DocumentElement.SelectNodes("MergeField")
                Dim at As Integer = CInt(e.GetAttribute("At"))
                MailMerge.Fields.Items.Add(New MailMergeField(New Range(Me, at, at), e.GetAttribute("Name")))
            Next
            For Each e As XmlElement In x.DocumentElement.SelectNodes("Table")
                Dim t As New Table(Me)
                For Each r As XmlElement In e.SelectNodes("Row")
                    Dim row As New List(Of Cell)
                    For Each c As XmlElement In r.SelectNodes("Cell")
                        row.Add(New Cell(Me, c.InnerText))
                    Next
                    t.Cells.Add(row)
                Next
                Tables.Add(t)
            Next
        End Sub

        ''' <summary>Closes the document unless a DocumentBeforeClose handler cancels it.</summary>
        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing)
            ' SaveChanges is ignored, so closing never saves, whereas Word saves, discards or
            ' prompts according to it.
            If Application.BeforeClose(Me) Then Return
            Application.Documents.Remove(Me)
        End Sub
    End Class

    Public Class Window
        Public ReadOnly Property Selection As Selection

        Friend Sub New(ByVal Doc As Document)
            Selection = New Selection With {.Range = New Range(Doc, Doc.Text.Length, Doc.Text.Length)}
        End Sub
    End Class

    ''' <summary>The insertion point; what is typed or inserted goes there and the point moves past it.</summary>
    Public Class Selection
        Public Property Range As Range

        Public Sub TypeText(ByVal Text As String)
            Range.Text = Text
            Range = New Range(Range.Doc, Range.Start + Text.Length, Range.Start + Text.Length)
        End Sub
    End Class

    ''' <summary>A span of a document's text (or of a table cell's own text).</summary>
    Public Class Range
        Friend ReadOnly Doc As Document
        Private OwnText As String
        Public ReadOnly Property Start As Integer
        Public ReadOnly Property [End] As Integer

        Friend Sub New(ByVal Doc As Document, ByVal Start As Integer, ByVal [End] As Integer, Optional ByVal OwnText As String = Nothing)
            Me.Doc = Doc
            Me.Start = Start
            Me.End = [End]
            Me.OwnText = OwnText
        End Sub

        Public Property Text As String
            Get
                If OwnText IsNot Nothing Then Return OwnText
                Return Doc.Text.Substring(Math.Min(Start, Doc.Text.Length), Math.Max(0, Math.Min([End], Doc.Text.Length) - Start))
            End Get
            Set(ByVal value As String)
                If OwnText IsNot Nothing Then
                    OwnText = value
                    Return
                End If
                Doc.Text = Doc.Text.Substring(0, Start) & value & Doc.Text.Substring(Math.Min([End], Doc.Text.Length))
            End Set
        End Property

        Public Sub Delete()
            Text = ""
        End Sub
    End Class

    Public Class Field
        Private ReadOnly Doc As Document
        Public ReadOnly Property Type As WdFieldType
        Public ReadOnly Property Code As Range
        Public ReadOnly Property Result As Range

        Friend Sub New(ByVal Doc As Document, ByVal Type As WdFieldType, ByVal Code As String, ByVal Result As String)
            Me.Doc = Doc
            Me.Type = Type
            Me.Code = New Range(Doc, 0, 0, Code)
            Dim at As Integer = Doc.Text.IndexOf(Result)
            Me.Result = If(at >= 0, New Range(Doc, at, at + Result.Length), New Range(Doc, 0, 0, Result))
        End Sub

        Public Sub Delete()
            Doc.Fields.Remove(Me)
        End Sub
    End Class

    Public Class MailMerge
        Private ReadOnly Doc As Document
        Public ReadOnly Property Fields As MailMergeFields
        Public Property MainDocumentType As WdMailMergeMainDocType = WdMailMergeMainDocType.wdNotAMergeDocument
        Public Property Destination As WdMailMergeDestination
        Public Property MailAddressFieldName As String
        Public Property MailSubject As String
        Public Property DataSourceName As String
        Public Property DataSourceQuery As String

        Friend Sub New(ByVal Doc As Document)
            Me.Doc = Doc
            Fields = New MailMergeFields(Doc)
        End Sub

        Private Records As List(Of Dictionary(Of String, String))

        ''' <summary>
        ''' Merges each data record into the main document's text (each merge field «Name» gets the
        ''' record's value): to a new document, one page a record, which becomes the application's
        ''' active document; or to e-mail, one Outlook mail a record to the address field's value.
        ''' </summary>
        Public Sub Execute(Optional ByVal Pause As Object = Nothing)
            ' Pause is ignored here; in Word, a true Pause stops the merge to report errors.
            If Records Is Nothing OrElse Records.Count = 0 Then Throw New Exception("Word could not merge the main document with the data source because the data records were empty or no data records matched your query options.")
            Dim pages As New List(Of String)
            For Each rec As Dictionary(Of String, String) In Records
                Dim text As String = Doc.Text
                For Each f As MailMergeField In Fields
                    text = text.Replace("«" & f.Name & "»", If(rec.ContainsKey(f.Name), rec(f.Name), ""))
                Next
                pages.Add(text)
            Next
            If Destination = WdMailMergeDestination.wdSendToEmail Then
                For i As Integer = 0 To Records.Count - 1
                    ' Each mail is only displayed, as an unsent .eml file, whereas Word's merge to
                    ' e-mail sends the messages.
                    Dim mail As New Outlook.MailItem With {.To = If(Records(i).ContainsKey(If(MailAddressFieldName, "")), Records(i)(MailAddressFieldName), ""), .Subject = MailSubject, .Body = pages(i)}
                    mail.Display()
                Next
                Return
            End If
            Dim result As Document = Doc.Application.Documents.Add()
            ' Records are separated by a plain page break character, whereas Word's merge to a new
            ' document separates them with section breaks.
            result.Text = String.Join(ChrW(12), pages)
            result.Fields.AddRange(Doc.Fields)
            result.Tables.AddRange(Doc.Tables)
            Doc.Application.ActiveDocument = result
            If Doc.Application.Visible Then result.Show()
        End Sub

        ''' <summary>
        ''' Reads the records of a SpreadsheetML workbook: the named range (or else the sheet) that
        ''' SQLStatement's "SELECT * FROM [Name]" names, its first row the field names.
        ''' </summary>
        Public Sub OpenDataSource(ByVal Name As String, Optional ByVal SQLStatement As Object = Nothing)
            If Not File.Exists(Name) Then Throw New FileNotFoundException("Word could not open the data source.", Name)
            DataSourceName = Name
            DataSourceQuery = CStr(SQLStatement)
            Dim source As String = Text.RegularExpressions.Regex.Match(If(DataSourceQuery, ""), "\[(.+?)\]").Groups(1).Value
            Dim x As New XmlDocument
            x.Load(Name)
            Dim ns As New XmlNamespaceManager(x.NameTable)
            ns.AddNamespace("ss", "urn:schemas-microsoft-com:office:spreadsheet")
            Dim sheet As String = source, r1 As Integer = 1, c1 As Integer = 1, r2 As Integer = Integer.MaxValue, c2 As Integer = Integer.MaxValue
            Dim named As XmlElement = CType(x.SelectSingleNode("//ss:NamedRange[@ss:Name='" & source & "']", ns), XmlElement)
            If named IsNot Nothing Then
                Dim m As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(named.GetAttribute("RefersTo", ns.LookupNamespace("ss")), "^=(.+)!R(\d+)C(\d+):R(\d+)C(\d+)$")
                sheet = m.Groups(1).Value
                r1 = CInt(m.Groups(2).Value) : c1 = CInt(m.Groups(3).Value) : r2 = CInt(m.Groups(4).Value) : c2 = CInt(m.Groups(5).Value)
            End If
            Dim ws As XmlNode = If(x.SelectSingleNode("//ss:Worksheet[@ss:Name='" & sheet & "']", ns), x.SelectSingleNode("//ss:Worksheet", ns))
            Dim cells As New Dictionary(Of Integer, Dictionary(Of Integer, String))
            Dim rowIndex As Integer = 0
            For Each row As XmlElement In ws.SelectNodes("ss:Table/ss:Row", ns)
                rowIndex = If(row.HasAttribute("Index", ns.LookupNamespace("ss")), CInt(row.GetAttribute("Index", ns.LookupNamespace("ss"))), rowIndex + 1)
                Dim colIndex As Integer = 0
                cells(rowIndex) = New Dictionary(Of Integer, String)
                For Each cell As XmlElement In row.SelectNodes("ss:Cell", ns)
                    colIndex = If(cell.HasAttribute("Index", ns.LookupNamespace("ss")), CInt(cell.GetAttribute("Index", ns.LookupNamespace("ss"))), colIndex + 1)
                    cells(rowIndex)(colIndex) = cell.InnerText
                Next
            Next
            Records = New List(Of Dictionary(Of String, String))
            If Not cells.ContainsKey(r1) Then Return
            Dim header As Dictionary(Of Integer, String) = cells(r1)
            For Each r As Integer In cells.Keys.Where(Function(k) k > r1 AndAlso k <= r2).OrderBy(Function(k) k)
                Dim rec As New Dictionary(Of String, String)
                For Each c As Integer In header.Keys.Where(Function(k) k >= c1 AndAlso k <= c2)
                    Dim value As String = Nothing
                    cells(r).TryGetValue(c, value)
                    rec(header(c)) = If(value, "")
                Next
                Records.Add(rec)
            Next
        End Sub
    End Class

    Public Class MailMergeFields
        Implements IEnumerable
        Private ReadOnly Doc As Document
        Friend ReadOnly Items As New List(Of MailMergeField)

        Friend Sub New(ByVal Doc As Document)
            Me.Doc = Doc
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        ''' <summary>Puts a merge field «Name» in place of the range's text.</summary>
        Public Function Add(ByVal Range As Range, ByVal Name As String) As MailMergeField
            Range.Text = "«" & Name & "»"
            Dim f As New MailMergeField(New Range(Doc, Range.Start, Range.Start), Name)
            Items.Add(f)
            Dim sel As Selection = Doc.ActiveWindow.Selection
            If sel.Range.Start = Range.Start Then sel.Range = New Range(Doc, Range.Start + Name.Length + 2, Range.Start + Name.Length + 2)
            Return f
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.ToList.GetEnumerator
        End Function
    End Class

    Public Class MailMergeField
        Public ReadOnly Property Code As Range
        Friend ReadOnly Name As String

        Friend Sub New(ByVal At As Range, ByVal Name As String)
            Me.Name = Name
            Code = New Range(Nothing, At.Start, At.Start, " MERGEFIELD " & Name & " ")
        End Sub
    End Class

    Public Class Table
        Private ReadOnly Doc As Document
        Friend ReadOnly Cells As New List(Of List(Of Cell))

        Friend Sub New(ByVal Doc As Document)
            Me.Doc = Doc
        End Sub

        ''' <summary>The cell at the 1-based row and column.</summary>
        Public Function Cell(ByVal Row As Integer, ByVal Column As Integer) As Cell
            ' A row or column outside the table throws the .NET ArgumentOutOfRangeException, not
            ' the COM error that Word raises for a missing cell.
            Return Cells(Row - 1)(Column - 1)
        End Function

        Public ReadOnly Property Columns As New TableColumns(Me)

        ''' <summary>The table's columns, counted and reached from 1.</summary>
        Public Class TableColumns
            Private ReadOnly Table As Table
            Friend Sub New(ByVal Table As Table)
                Me.Table = Table
            End Sub

            Public ReadOnly Property Count As Integer
                Get
                    Return If(Table.Cells.Count = 0, 0, Table.Cells(0).Count)
                End Get
            End Property

            Default Public ReadOnly Property Item(ByVal Index As Integer) As Column
                Get
                    Return New Column(Table, Index)
                End Get
            End Property
        End Class

        Public Class Column
            Private ReadOnly Table As Table, Index As Integer
            Friend Sub New(ByVal Table As Table, ByVal Index As Integer)
                Me.Table = Table
                Me.Index = Index
            End Sub

            ''' <summary>Takes the column's cell out of every row.</summary>
            Public Sub Delete()
                For Each row As List(Of Cell) In Table.Cells
                    If Index <= row.Count Then row.RemoveAt(Index - 1)
                Next
            End Sub
        End Class

        Public ReadOnly Property Rows As New TableRows(Me)

        Public Class TableRows
            Private ReadOnly Table As Table
            Friend Sub New(ByVal Table As Table)
                Me.Table = Table
            End Sub

            Public Sub Add()
                Dim row As New List(Of Cell)
                For i As Integer = 1 To Table.Columns.Count
                    row.Add(New Cell(Table.Doc, ""))
                Next
                Table.Cells.Add(row)
            End Sub
        End Class
    End Class

    Public Class Cell
        Public ReadOnly Property Range As CellRange

        Friend Sub New(ByVal Doc As Document, ByVal Text As String)
            Range = New CellRange With {.Text = Text}
        End Sub
    End Class

    ''' <summary>A cell's text; Word ends it with CR and the end-of-cell mark.</summary>
    Public Class CellRange
        Private _Text As String = ""
        Public Property Text As String
            Get
                Return _Text & vbCr & ChrW(7)
            End Get
            Set(ByVal value As String)
                _Text = value.Replace(vbCr & ChrW(7), "")
            End Set
        End Property
    End Class

End Namespace
