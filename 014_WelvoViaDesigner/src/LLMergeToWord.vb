Imports System.IO
Imports Microsoft.Office.Interop
Imports Act.Framework.CustomEntities

''' <summary>
''' The merge for the "Liquor License" custom option: a Word template over one License record and
''' one Buyer Opp record of the current group; the license record is the primary record of the merge.
''' Its merge fields (from LLMergeWordToolbar) are License__, Buyer__, My__, Contact__, Company__,
''' Group__ and the license table's relationship fields.
''' </summary>
Public Class LLMergeToWord
    Private ReadOnly MetadataManager As MetaDataManager

    Public Enum MergeTypes As Integer
        Word = 0
        Email = 1
    End Enum

    Public Sub New(ByVal MetadataManager As MetaDataManager)
        Me.MetadataManager = MetadataManager
    End Sub

    Public Sub EditTemplate(ByVal IsNew As Boolean, ByVal LicenseTable As CustomTable, ByVal BuyerOppTable As CustomTable)
        Dim merge As New MergeToWord(MetadataManager)
        merge.EditTemplate(IsNew, Function(doc) New LLMergeWordToolbar(MetadataManager, LicenseTable, BuyerOppTable, doc))
    End Sub

    ''' <summary>
    ''' Merges the chosen template with the two records (Contact, or else the license's first
    ''' contact, for the Contact__ fields) to a new Word document or to e-mail.
    ''' </summary>
    Public Sub MergeToWord(ByVal License As CustomSubEntity, ByVal BuyerOpp As CustomSubEntity, ByVal LicenseTable As CustomTable, ByVal BuyerOppTable As CustomTable, ByVal Contact As Act.Framework.Contacts.Contact, ByVal MergeType As MergeTypes)
        ' Template editing checks the same feature, so neither editing nor merging opens Word or a
        ' dialog unless the MergeToWord feature is present.
        If Not MetadataManager.ContainsFeature(Globals.Features.MergeToWord) Then
            Globals.FeatureNotAvailable()
            Exit Sub
        End If
        ' Templates are chosen from the workgroup's Templates folder, the same folder that
        ' EditTemplate saves new .adtd templates into.
        Dim ofd As New OpenFileDialog With {.Filter = "{(*.adtd)}|*.adtd", .InitialDirectory = MetadataManager.ActFwk.SupplementalFileManager.Workgroup.Path & "\Templates"}
        If ofd.ShowDialog() <> DialogResult.OK Then Exit Sub

        ' Keys are merge-field names as the template holds them: a License field displayed as
        ' "Sale Date" becomes License__Sale_Date. A later key with the same name overwrites an
        ' earlier one, so the order of these calls decides which value wins.
        Dim values As New Dictionary(Of String, String)
        AddValues(values, "License__", LicenseTable.FieldDescriptors, License)
        AddValues(values, "Buyer__", BuyerOppTable.FieldDescriptors, BuyerOpp)
        AddValues(values, "My__", MetadataManager.ATM(MetaDataManager.EntityTypes.Contact).FieldDescriptors, MetadataManager.ActFwk.CurrentUser.Contact)
        ' With no contact passed, the license's first linked contact fills the Contact__ fields.
        ' If it has none, First returns Nothing, AddValues adds no keys, and those fields merge as
        ' empty strings.
        If Contact Is Nothing Then Contact = CType(First(License.GetContacts(Nothing)), Act.Framework.Contacts.Contact)
        AddValues(values, "Contact__", MetadataManager.ATM(MetaDataManager.EntityTypes.Contact).FieldDescriptors, Contact)
        AddValues(values, "Company__", MetadataManager.ATM(MetaDataManager.EntityTypes.Company).FieldDescriptors, First(License.GetCompanies(Nothing)))
        AddValues(values, "Group__", MetadataManager.ATM(MetaDataManager.EntityTypes.Group).FieldDescriptors, First(License.GetGroups(Nothing)))

        ' GetTempFileName creates an empty file, which is deleted at once. Only its name with
        ' ".xls" appended is used for the data file.
        Dim exc As New Word.Application
        Dim doc As Word.Document = exc.Documents.Open(ofd.FileName)
        Dim tempFile As String = Path.GetTempFileName
        File.Delete(tempFile)
        Dim dataFile As String = tempFile & ".xls"
        Try
            Dim ExcelApp As New Excel.Application
            Dim wb As Excel.Workbook = ExcelApp.Workbooks.Add
            Dim ws As Excel.Worksheet = wb.Worksheets.Add
            ' Each merge field in the template gets one column, with its name in row 1 and its
            ' value in row 2. The data source therefore holds exactly one record.
            Dim index As Integer = 1
            For Each f As Word.MailMergeField In doc.MailMerge.Fields
                ' A field code such as " MERGEFIELD License__Name " is cut down to License__Name
                ' before its value is looked up. A field with no value gets an empty cell.
                Dim name As String = Trim(f.Code.Text.Replace("MERGEFIELD ", ""))
                Dim value As String = Nothing
                values.TryGetValue(name, value)
                CType(ws.Cells(1, index), Excel.Range).Value = name
                ' The text number format keeps Excel from converting values, for example dropping
                ' the leading zeros of a number.
                CType(ws.Cells(2, index), Excel.Range).NumberFormat = "@"
                CType(ws.Cells(2, index), Excel.Range).Value = If(value, "")
                index += 1
            Next
            ' The filled block gets the defined name Sheet4, which the SELECT statement below
            ' reads. With no merge fields, index stays 1 and no name is defined.
            If index > 1 Then ws.Range(ws.Cells(1, 1), ws.Cells(2, index - 1)).Name = "Sheet4"
            wb.SaveAs(dataFile)
            wb.Close(False)
            ExcelApp.Quit()
            doc.MailMerge.OpenDataSource(Name:=dataFile, SQLStatement:="SELECT * FROM [Sheet4]")

            Dim merge As New MergeToWord(MetadataManager)
            ' Word merges to a new document that FinishMerge leaves visible. E-mail first asks for
            ' the address field and subject; if that dialog is cancelled, the template is closed
            ' and Word quits without merging.
            If MergeType = MergeTypes.Word Then
                doc.MailMerge.MainDocumentType = Word.WdMailMergeMainDocType.wdFormLetters
                doc.MailMerge.Destination = Word.WdMailMergeDestination.wdSendToNewDocument
                ' The empty file name means the merged result is shown in Word but not saved.
                merge.FinishMerge(exc, doc, dataFile, "", False)
            Else
                doc.MailMerge.MainDocumentType = Word.WdMailMergeMainDocType.wdEMail
                doc.MailMerge.Destination = Word.WdMailMergeDestination.wdSendToEmail
                Dim wep As New WordEmailPopup(doc) With {.TopMost = True, .StartPosition = FormStartPosition.CenterScreen}
                If wep.ShowDialog() = DialogResult.OK Then
                    doc.MailMerge.MailAddressFieldName = wep.EmailField
                    doc.MailMerge.MailSubject = wep.Subject
                    merge.FinishMerge(exc, doc, dataFile, "", True)
                Else
                    doc.Close(False)
                    exc.Quit()
                End If
            End If
        Catch ex As Exception
            ' On any failure Word is made visible, so the user can see the open instance and close
            ' it.
            Log.WriteToLog("There was an error performing the merge", ex, Log.DiagnosticLevel.ErrorLog)
            exc.Visible = True
        End Try
    End Sub

    ''' <summary>Adds the record's value of each field under Prefix and the field's name as the toolbar writes it.</summary>
    Private Sub AddValues(ByVal Values As Dictionary(Of String, String), ByVal Prefix As String, ByVal Fields As List(Of Field), ByVal Record As Act.Framework.MutableEntities.MutableEntity)
        ' A missing record adds no keys, so the merge fields for that record come out empty.
        If Record Is Nothing Then Return
        For Each f As Field In Fields
            Dim name As String
            ' A relationship field is keyed by the relationship's child-table field name, not by
            ' Prefix. Such keys from different tables can therefore collide, and the later value
            ' wins.
            If f.IsRelatedEntityField Then
                name = (CType(f.FieldDescriptor, RelatedEntityFieldDescriptor).Relationship.ChildTableFieldName & "__" & f.DisplayName).Replace(" ", "_").Replace("-", "")
            Else
                name = (Prefix & f.DisplayName).Replace(" ", "_").Replace("-", "")
            End If
            ' Convert.ToString turns a Nothing value into an empty string.
            Values(name) = Convert.ToString(f.GetValue(Record))
        Next
    End Sub

    ''' <summary>
    ''' Returns the first entity, or Nothing for a null or empty list. Callers can pass the result
    ''' straight to AddValues, which skips Nothing.
    ''' </summary>
    Private Function First(ByVal List As Act.Framework.Entities.EntityList) As Act.Framework.MutableEntities.MutableEntity
        If List Is Nothing OrElse List.Count = 0 Then Return Nothing
        Return CType(List.GetEntity(0), Act.Framework.MutableEntities.MutableEntity)
    End Function
End Class
