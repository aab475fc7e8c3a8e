' Stand-in for Microsoft Word driven through Microsoft.Office.Interop.Word: a document is its text
' with the fields, merge fields and tables placed in it; Documents.Open reads and SaveAs writes it
' as a plain XML file a person can read (<Document><Text>, <Field>, <MergeField>, <Table>). Mail
' merge keeps its data source, type and destination.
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
        Public Property Visible As Boolean
        Public ReadOnly Property Version As String = "14.0"
        ''' <summary>The document made last (by Documents.Add or a merge) or opened.</summary>
        Public Property ActiveDocument As Document

        Public Sub Quit(Optional ByVal SaveChanges As Object = Nothing)
            Documents.Clear()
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

        Public Sub SaveAs(ByVal FileName As Object)
            Using w As XmlWriter = XmlWriter.Create(CStr(FileName), New XmlWriterSettings With {.Indent = True})
                w.WriteStartElement("Document")
                w.WriteElementString("Text", Text)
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
            Text = x.DocumentElement.SelectSingleNode("Text").InnerText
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

        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing)
            Application.Documents.Remove(Me)
        End Sub
    End Class

    Public Class Window
        Public ReadOnly Property Selection As Selection

        Friend Sub New(ByVal Doc As Document)
            Selection = New Selection With {.Range = New Range(Doc, Doc.Text.Length, Doc.Text.Length)}
        End Sub
    End Class

    Public Class Selection
        Public Property Range As Range
    End Class

    ''' <summary>A span of a document's text (or of a table cell's own text).</summary>
    Public Class Range
        Private ReadOnly Doc As Document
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

        ''' <summary>
        ''' Merges to a new document, which becomes the application's active document. The
        ''' stand-in does not read the data source: the new document is a copy of the main one.
        ''' </summary>
        Public Sub Execute(Optional ByVal Pause As Object = Nothing)
            Dim result As Document = Doc.Application.Documents.Add()
            result.Text = Doc.Text
            result.Fields.AddRange(Doc.Fields)
            result.Tables.AddRange(Doc.Tables)
            Doc.Application.ActiveDocument = result
        End Sub

        Public Sub OpenDataSource(ByVal Name As String, Optional ByVal SQLStatement As Object = Nothing)
            If Not File.Exists(Name) Then Throw New FileNotFoundException("Word could not open the data source.", Name)
            DataSourceName = Name
            DataSourceQuery = CStr(SQLStatement)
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
