' Runs a Word mail merge of Act framework records. A PerformMerge overload opens a Word template
' through COM interop, rejects templates holding [ACTFIELD] codes and converts .adt templates. It
' then fills child tables in the document directly, writes the merge data to a temporary Excel
' workbook and attaches that workbook as the data source before calling FinishMerge. Column
' headers in the workbook must equal the template's merge field names: a prefix plus a display
' name, with spaces and ampersands turned into underscores and hyphens and slashes dropped. The
' list overload keeps its records in CSEs, which exc_DocumentBeforePrint reads later to record
' history.
Imports System.Data.OleDb
Imports System.IO
Imports System.Threading

Imports Microsoft.Office.Interop

Imports System.Drawing.Printing

Imports Act.Framework
Imports Act.Framework.CustomEntities
Imports Act.Framework.ComponentModel
Imports Act.Framework.MutableEntities
Imports Act.Framework.SupplementalFiles

Imports System.Configuration
Imports System.Globalization

Partial Public Class MergeToWord

    ''' <summary>
    ''' Win32 PostMessageA from user32. It queues a message for a window and returns without
    ''' waiting. Here it sends WM_QUIT to the Excel main window handle after Quit has been called on
    ''' the Excel application.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("user32", EntryPoint:="PostMessageA", CharSet:=System.Runtime.InteropServices.CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)> _
    Public Shared Function PostMessage(ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    End Function

    ''' <summary>
    ''' Standard Windows message number that ends a window's message loop. It is posted to the Excel
    ''' window after every workbook this class writes.
    ''' </summary>
    Private Const WM_QUIT As Integer = &H12

    ''' <summary>
    ''' The manager passed in is the only source this class uses for feature checks, the Act
    ''' framework instance, entity metadata and field descriptors.
    ''' </summary>
    Public Sub New(ByVal MetadataManager As MetaDataManager)
        _MetadataManager = MetadataManager
    End Sub

    Private _MetadataManager As MetaDataManager
    Private ReadOnly Property MetadataManager() As MetaDataManager
        Get
            Return _MetadataManager
        End Get
    End Property

    ''' <summary>
    ''' Passes an empty saved-document name. The Word branch of the main overload then calls
    ''' FinishMerge with its final flag set to False.
    ''' </summary>
    Public Sub PerformMerge(ByVal Record As Act.Framework.MutableEntities.MutableEntity, ByVal Entity As ACTEntity, ByVal TemplateName As String, ByVal MergeType As MergeTypes)
        Me.PerformMerge(Record, Entity, TemplateName, "", MergeType)
    End Sub
    ''' <summary>
    ''' Merges one record. Steps run in order: feature check, template choice, open in Word,
    ''' template checks, child tables, a one-row data file, data source, then the Word or e-mail
    ''' finish. A failure while opening the template, writing the data file or loading it is logged,
    ''' and the Word instance is left open and visible instead of closed.
    ''' </summary>
    Public Sub PerformMerge(ByVal Record As Act.Framework.MutableEntities.MutableEntity, ByVal Entity As ACTEntity, ByVal TemplateName As String, ByVal SavedDocFileName As String, ByVal MergeType As MergeTypes)
        ' Without the merge feature the method stops before creating any dialog, Word or Excel
        ' object.
        If Not MetadataManager.ContainsFeature(Globals.Features.MergeToWord) Then
            Globals.FeatureNotAvailable()
            Exit Sub
        End If

        Dim doc As Word.Document = Nothing
        Dim exc As Word.Application = Nothing
        ' The dialog is built on every call, but the OrElse below shows it only when no template
        ' name was passed in.
        Dim ofd As New OpenFileDialog
        ofd.Filter = "{(*.adtd)}|*.adtd"
        ' The dialog starts in the Templates folder under the workgroup's supplemental file path.
        ofd.InitialDirectory = MetadataManager.ActFwk.SupplementalFileManager.Workgroup.Path & "\" & "Templates"

        Try
            ' OrElse short-circuits, so a non-empty TemplateName skips the dialog. If the dialog
            ' is cancelled, nothing inside the If runs and the method ends without starting Word.
            If Not String.IsNullOrEmpty(TemplateName) OrElse ofd.ShowDialog() = DialogResult.OK Then
                'Code to open Word.

                Globals.ShowUpdatingForm("Creating Document") = True
                ' A fresh Word instance is started for each merge rather than an existing one
                ' being reused.
                exc = New Word.Application

                'Open the data source and the main document.
                If Not String.IsNullOrEmpty(ofd.FileName) Then
                    TemplateName = ofd.FileName
                End If

                Try
                    doc = exc.Documents.Open(TemplateName)
                    ' Templates containing Act field codes are closed unsaved and Word quits
                    ' before any upgrade or data work starts.
                    If IsACTTemplate(doc) Then
                        ' The progress form is hidden first so the message box is not left behind
                        ' it.
                        Globals.ShowUpdatingForm = False
                        MsgBox("This template was created as an ACT! template, not as a WelvoVia Designer template and cannot be used.  You must create your template using Designer.", MsgBoxStyle.Information)
                        doc.Close(False)
                        exc.Quit(False)

                        Exit Sub
                    End If


                    ' The extension comparison is exact and case-sensitive, so only a lower-case
                    ' .adt file is converted. The conversion runs silently because ShowNotice is
                    ' False.
                    If Path.GetExtension(TemplateName) = ".adt" Then
                        UpdateOldTemplate(doc, False)
                    End If

                Catch ex As Exception
                    Log.WriteToLog("There was a problem opening the template file.", ex, Log.DiagnosticLevel.ErrorLog, , True)
                    ' The document may still be Nothing here if Open itself failed.
                    HandleMergeError(exc, doc)
                    Exit Sub
                End Try

                ' Child tables are filled before the data file is built. Their marker text is
                ' replaced with captions and rows by then, so the merge engine only ever sees
                ' ordinary table text.
                CreateSubTables(doc, Entity, Record)

                ' GetTempFileName creates a zero-byte .tmp file, which is removed. The data file
                ' is a separate path with ".xls" appended.
                Dim tempFile As String = Path.GetTempFileName
                File.Delete(tempFile)
                Dim dataFile As String = tempFile & ".xls"
                Log.WriteToLog("Creating temporary data file: " & dataFile, Log.DiagnosticLevel.InfoLog)

                Try
                    ' CreateMailMergeDataFile writes one worksheet row per list item. Wrapping the
                    ' single record gives a header row plus exactly one data row.
                    Dim ar As New ArrayList
                    ar.Add(Record)

                    CreateMailMergeDataFile(dataFile, ar, Entity, exc, doc)
                Catch ex As Exception
                    Log.WriteToLog("There was a problem creating the temporary data file: " & dataFile, ex, Log.DiagnosticLevel.ErrorLog, , True)
                    HandleMergeError(exc, doc)
                    Exit Sub
                End Try

                Try
                    ' "Sheet4" is the workbook-level range name that CreateMailMergeDataFile
                    ' defines over the header and data rows. That name is defined only when at
                    ' least one column was written.
                    doc.MailMerge.OpenDataSource(Name:=dataFile, SQLStatement:="SELECT * FROM [Sheet4]")
                Catch ex As Exception
                    Log.WriteToLog("There was a problem loading the temporary data file: " & dataFile, ex, Log.DiagnosticLevel.ErrorLog, , True)
                    HandleMergeError(exc, doc)
                    Exit Sub
                End Try

                ' Any MergeTypes value other than Word takes the e-mail branch.
                If MergeType = MergeTypes.Word Then
                    doc.MailMerge.MainDocumentType = Word.WdMailMergeMainDocType.wdFormLetters
                    doc.MailMerge.Destination = Word.WdMailMergeDestination.wdSendToNewDocument

                    ' The final argument is True only when a saved-document name was supplied.
                    FinishMerge(exc, doc, dataFile, SavedDocFileName, Not String.IsNullOrEmpty(SavedDocFileName))
                Else
                    ' The progress form is hidden before the modal e-mail popup opens.
                    Globals.ShowUpdatingForm("Creating Document") = False


                    doc.MailMerge.MainDocumentType = Word.WdMailMergeMainDocType.wdEMail
                    doc.MailMerge.Destination = Word.WdMailMergeDestination.wdSendToEmail

                    ' The popup is given the document. On OK it supplies the merge field that
                    ' holds the address and the subject line.
                    Dim wep As New WordEmailPopup(doc)
                    wep.TopMost = True
                    wep.StartPosition = FormStartPosition.CenterScreen
                    If wep.ShowDialog() = DialogResult.OK Then
                        doc.MailMerge.MailAddressFieldName = wep.EmailField
                        doc.MailMerge.MailSubject = wep.Subject

                        ' E-mail merges pass True as the final argument whatever SavedDocFileName
                        ' holds.
                        FinishMerge(exc, doc, dataFile, SavedDocFileName, True)
                    Else
                        ' On cancel, the template is closed unsaved. The Normal template is
                        ' flagged as saved so quitting Word does not ask to save it.
                        doc.Close(False)

                        exc.NormalTemplate.Saved = True
                        exc.Quit()

                        doc = Nothing
                        exc = Nothing
                    End If


                End If

            End If

        Catch ex As Exception
            Globals.ShowUpdatingForm("Creating Document") = False

            ' The match is on Word's exact message text. Any other wording, including the same
            ' error in another language, falls through to the log branch.
            If ex.Message = "Word could not merge the main document with the data source because the data records were empty or no data records matched your query options." Then
                MsgBox("There was no data to merge.  At least one field that will be merged must be filled in.", MsgBoxStyle.Information)
            Else
                Log.WriteToLog("There was an error performing the merge", ex, Log.DiagnosticLevel.ErrorLog)
            End If

            ' After an unexpected error the Word instance is shown, not closed, and the document
            ' stays open in it.
            If Not exc Is Nothing Then
                exc.Visible = True
            End If
        Finally
            ' An Exit Sub inside the Try still runs this block, so every early return hides the
            ' progress form.
            Globals.ShowUpdatingForm("Creating Document") = False
        End Try
    End Sub

    ''' <summary>
    ''' Set by the list overload and kept after it returns. The single-record overload does not
    ''' touch it, so the print handler sees the last list passed in, or Nothing if none was.
    ''' </summary>
    Private CSEs As ArrayList
    ''' <summary>
    ''' Multi-record variant of the merge. Its differences are: records are kept in CSEs, child
    ''' tables are filled only for a single record, the no-fields case and a missing data file
    ''' cancel quietly, and the final error path closes Word instead of showing it. FinishMerge is
    ''' always called with an empty saved-document name.
    ''' </summary>
    Public Sub PerformMerge(ByVal CSE As ArrayList, ByVal PrimaryTable As CustomTable, ByVal TemplateName As String, ByVal MergeType As MergeTypes)
        If Not MetadataManager.ContainsFeature(Globals.Features.MergeToWord) Then
            Globals.FeatureNotAvailable()
            Exit Sub
        End If

        ' Stored before the template opens, so the print handler can reach these records even if
        ' the merge later fails.
        CSEs = CSE

        Dim doc As Word.Document = Nothing
        Dim exc As Word.Application = Nothing
        Dim ofd As New OpenFileDialog
        ofd.Filter = "{(*.adtd)}|*.adtd"
        ofd.InitialDirectory = MetadataManager.ActFwk.SupplementalFileManager.Workgroup.Path & "\" & "Templates"

        Try
            ' Same short-circuit as the single-record overload: the dialog appears only when no
            ' template name was passed in.
            If Not String.IsNullOrEmpty(TemplateName) OrElse ofd.ShowDialog() = DialogResult.OK Then
                'Code to open Word.

                Globals.ShowUpdatingForm("Creating Document") = True
                exc = New Word.Application

                'Open the data source and the main document.
                If Not String.IsNullOrEmpty(ofd.FileName) Then
                    TemplateName = ofd.FileName
                End If

                Try
                    doc = exc.Documents.Open(TemplateName)
                    ' Same rejection of Act field-code templates: the document is closed unsaved
                    ' and Word quits.
                    If IsACTTemplate(doc) Then
                        Globals.ShowUpdatingForm = False
                        MsgBox("This template was created as an ACT! template, not as a WelvoVia Designer template and cannot be used.  You must create your template using Designer.", MsgBoxStyle.Information)
                        doc.Close(False)
                        exc.Quit(False)

                        Exit Sub
                    End If


                    If Path.GetExtension(TemplateName) = ".adt" Then
                        UpdateOldTemplate(doc, False)
                    End If

                Catch ex As Exception
                    Log.WriteToLog("There was a problem opening the template file.", ex, Log.DiagnosticLevel.ErrorLog, , True)
                    HandleMergeError(exc, doc)
                    Exit Sub
                End Try


                ' Child tables can hold rows for only one parent. With two or more records the
                ' user is told, but the merge carries on and the child table's marker row is left
                ' as it is. With zero records only the check runs.
                If CSE.Count = 1 Then
                    CreateSubTables(doc, PrimaryTable, CSE(0))
                ElseIf ShouldCreateSubTables(doc) Then
                    MsgBox("This document contains a child table.  You cannot merge more than one record when a document template contains a child table.", MsgBoxStyle.Information)
                End If

                Dim tempFile As String = Path.GetTempFileName
                File.Delete(tempFile)
                Dim dataFile As String = tempFile & ".xls"
                Log.WriteToLog("Creating temporary data file: " & dataFile, Log.DiagnosticLevel.InfoLog)

                Try
                    ' CreateMailMergeDataFile throws with the exact text "There are no fields to
                    ' merge" when the template has no merge fields, and that text is matched
                    ' below.
                    CreateMailMergeDataFile(dataFile, CSE, PrimaryTable, exc, doc)
                Catch ex As Exception
                    ' Only this exact message leads to a quiet cancel. Any other exception is
                    ' logged and Word is left visible.
                    If ex.Message = "There are no fields to merge" Then
                        MsgBox("There are no fields in this document to merge.  Cancelling merge", MsgBoxStyle.Information, "Cancel")

                        doc.Close(False)
                        exc.NormalTemplate.Saved = True
                        exc.Quit()

                        doc = Nothing
                        exc = Nothing

                        Exit Sub
                    Else
                        Log.WriteToLog("There was a problem creating the temporary data file: " & dataFile, ex, Log.DiagnosticLevel.ErrorLog, , True)
                        HandleMergeError(exc, doc)
                        Exit Sub
                    End If

                End Try

                Try
                    ' A missing workbook cancels the merge with a message and closes Word rather
                    ' than letting OpenDataSource fail.
                    If File.Exists(dataFile) Then
                        doc.MailMerge.OpenDataSource(Name:=dataFile, SQLStatement:="SELECT * FROM [Sheet4]")
                    Else
                        MsgBox("The temporary spreadsheet file could not be found.  Cancelling merge.", MsgBoxStyle.Information, "Cancel")

                        doc.Close(False)
                        exc.NormalTemplate.Saved = True
                        exc.Quit()

                        doc = Nothing
                        exc = Nothing

                        Exit Sub
                    End If
                Catch ex As Exception
                    Log.WriteToLog("There was a problem loading the temporary data file: " & dataFile, ex, Log.DiagnosticLevel.ErrorLog, , True)
                    HandleMergeError(exc, doc)
                    Exit Sub
                End Try

                If MergeType = MergeTypes.Word Then
                    doc.MailMerge.MainDocumentType = Word.WdMailMergeMainDocType.wdFormLetters
                    doc.MailMerge.Destination = Word.WdMailMergeDestination.wdSendToNewDocument

                    ' Form letters go to a new document with no save name and a False final flag.
                    FinishMerge(exc, doc, dataFile, "", False)
                Else
                    Globals.ShowUpdatingForm("Creating Document") = False

                    doc.MailMerge.MainDocumentType = Word.WdMailMergeMainDocType.wdEMail
                    doc.MailMerge.Destination = Word.WdMailMergeDestination.wdSendToEmail

                    Dim wep As New WordEmailPopup(doc)
                    wep.TopMost = True
                    wep.StartPosition = FormStartPosition.CenterScreen
                    If wep.ShowDialog() = DialogResult.OK Then
                        doc.MailMerge.MailAddressFieldName = wep.EmailField
                        doc.MailMerge.MailSubject = wep.Subject

                        ' E-mail merges pass True as the final argument here too.
                        FinishMerge(exc, doc, dataFile, "", True)
                    Else
                        doc.Close(False)

                        exc.NormalTemplate.Saved = True
                        exc.Quit()

                        doc = Nothing
                        exc = Nothing
                    End If


                End If

            End If

        Catch ex As Exception
            Globals.ShowUpdatingForm("Creating Document") = False

            If ex.Message = "Word could not merge the main document with the data source because the data records were empty or no data records matched your query options." Then
                MsgBox("There was no data to merge.  At least one field that will be merged must be filled in.", MsgBoxStyle.Information)
            Else
                Log.WriteToLog("There was an error performing the merge", ex, Log.DiagnosticLevel.ErrorLog)
            End If

            ' Unlike the single-record overload, this error path tries to close the document and
            ' quit Word. Any exception raised during that cleanup is swallowed.
            If Not exc Is Nothing Then
                Try
                    doc.Close(False)

                    exc.NormalTemplate.Saved = True
                    exc.Quit()

                    doc = Nothing
                    exc = Nothing
                Catch ex2 As Exception
                End Try
            End If

        Finally
            Globals.ShowUpdatingForm("Creating Document") = False
        End Try
    End Sub

    Private Sub exc_MailMergeAfterMerge(ByVal Doc As Microsoft.Office.Interop.Word.Document, ByVal DocResult As Microsoft.Office.Interop.Word.Document)
        Dim version As String = DocResult.Application.Version
    End Sub

    ''' <summary>
    ''' Asks whether to record a "Letter Sent" history entry for each merged record, with the
    ''' saved document attached. Cancel is never set and errors are logged, not passed on, so printing
    ''' always goes ahead.
    ''' </summary>
    Private Sub exc_DocumentBeforePrint(ByVal Doc As Microsoft.Office.Interop.Word.Document, ByRef Cancel As Boolean)
        ' Any exception in this handler, including the wrapped save failure, ends in the outer
        ' Catch. Cancel is untouched, so printing proceeds either way.
        Try

            'Display a dialog here to ask if the user wants to record history.
            If Not CSEs Is Nothing Then
                Dim RecordHistoryForm As New MailMergeRecordHistoryForm
                ' History is written only when the dialog returns OK and its record-history option
                ' is set.
                If RecordHistoryForm.ShowDialog = DialogResult.OK AndAlso RecordHistoryForm.RecordHistory Then
                    Dim fn As String = RecordHistoryForm.Filename
                    ' The document is saved into the temp folder under the name the user typed,
                    ' with no extension added by this code.
                    Dim fileName As String = Path.GetTempPath & fn

                    Try
                        Doc.SaveAs(fileName)

                    Catch ex As Exception
                        ' The save failure is wrapped and rethrown to the outer Catch, which logs
                        ' it and skips the history.
                        Throw New Exception("Document could not be saved.", ex)
                    End Try


                    ' Reset so that an empty value after the search means no saved file was found.
                    fileName = ""

                    ' The saved file is located by its name without extension, so whatever
                    ' extension it ended up with, for example Letter.doc for the name Letter, it
                    ' still matches. The first match in the directory listing is taken.
                    Dim fileList() As String = System.IO.Directory.GetFiles(Path.GetTempPath)
                    Dim curFile As String

                    For Each curFile In fileList
                        If Path.GetFileNameWithoutExtension(curFile) = fn Then
                            fileName = curFile
                            Exit For
                        End If
                    Next


                    ' If no temp file matched, no history is recorded and no error is raised.
                    If Not String.IsNullOrEmpty(fileName) Then
                        ' The "Letter Sent" history type is looked up once and shared by every
                        ' history created in the loop.
                        Dim Type As Act.Framework.Histories.HistoryType = MetadataManager.ActFwk.Histories.GetHistoryType("Letter Sent")
                        Globals.ShowUpdatingForm("Recording History") = True
                        For Each cse As CustomSubEntity In CSEs
                            ' A separate attachment is created for each record from the same temp
                            ' file, so no two histories share one attachment object.
                            Dim att As Attachment = MetadataManager.ActFwk.SupplementalFileManager.CreateAttachment(Act.Framework.SupplementalFiles.AttachmentMate.History, fileName, fn, False)

                            Dim hist As Histories.History = Nothing

                            ' Only InvalidOperationException is caught. If CreateHistory throws,
                            ' hist stays Nothing and the record is skipped. If a later setter
                            ' throws, hist keeps the values set before it.
                            Try
                                hist = MetadataManager.ActFwk.Histories.CreateHistory()
                                hist.HistoryType = Type
                                hist.Regarding = RecordHistoryForm.Regarding
                                hist.Attachment = att
                                hist.StartTime = Now
                                hist.EndTime = Now
                                hist.ManageUserID = MetadataManager.ActFwk.CurrentUser.ID
                                hist.CreateUserID = MetadataManager.ActFwk.CurrentUser.ID
                            Catch ex As InvalidOperationException

                            End Try

                            ' Update runs only after a non-empty list is assigned. A record with
                            ' no contacts, companies or groups never has Update called on its
                            ' history.
                            If Not hist Is Nothing Then
                                Dim ContactList As Act.Framework.Contacts.ContactList = cse.GetContacts(Nothing)
                                If Not ContactList Is Nothing AndAlso ContactList.Count > 0 Then
                                    hist.ContactList = ContactList
                                    hist.Update()
                                End If

                                Dim compList As Act.Framework.Companies.CompanyList = cse.GetCompanies(Nothing)
                                If Not compList Is Nothing AndAlso compList.Count > 0 Then
                                    hist.CompanyList = compList
                                    hist.Update()
                                End If

                                Dim groupList As Act.Framework.Groups.GroupList = cse.GetGroups(Nothing)
                                If Not groupList Is Nothing AndAlso groupList.Count > 0 Then
                                    hist.GroupList = groupList
                                    hist.Update()
                                End If
                            End If

                        Next
                        Globals.ShowUpdatingForm("Recording History") = False
                    End If

                End If

            End If

        Catch ex As Exception
            Globals.ShowUpdatingForm("Recording History") = False
            Log.WriteToLog("There was a problem recording history.", ex, Log.DiagnosticLevel.ErrorLog, , True)
        End Try


    End Sub

    ''' <summary>
    ''' Leaves the Word instance running and makes it visible. It does not close the document or
    ''' quit Word.
    ''' </summary>
    Private Sub HandleMergeError(ByVal exc As Word.Application, ByVal doc As Word.Document)
        If Not exc Is Nothing Then
            exc.Visible = True
        End If


    End Sub

    ''' <summary>
    ''' A table counts as a child table when its row 1, column 2 cell contains "designer.", in any
    ''' letter case. A table whose cell lookup throws, for example one without that cell, counts as
    ''' not a child table.
    ''' </summary>
    Private Function ShouldCreateSubTables(ByVal doc As Word.Document) As Boolean
        For Each tbl As Microsoft.Office.Interop.Word.Table In doc.Tables
            Try
                If tbl.Columns.Count > 1 AndAlso tbl.Cell(1, 2).Range.Text.ToLower.Contains("designer.") Then
                    Return True
                End If
            Catch ex As Exception
            End Try
        Next

        Return False
    End Function

    ''' <summary>
    ''' Fills child tables in place. The header row of such a table has cells whose text looks like
    ''' Designer.Orders.Amount: the part between the first and last dot names the child table, and
    ''' the part after the last dot names a field. A field name may carry [h] to delete the column,
    ''' [s] or [s2] to mark the first or second sort column, and ?Caption to set the header text.
    ''' Rows are then filled from the related records of Entity.
    ''' </summary>
    Private Sub CreateSubTables(ByVal doc As Word.Document, ByVal PrimaryTable As ACTEntity, ByVal Entity As Act.Framework.MutableEntities.MutableEntity)

        For Each tbl As Microsoft.Office.Interop.Word.Table In doc.Tables()
            Dim tCell As Word.Cell = Nothing
            Try
                ' Cell throws when row 1 has no second cell, so tCell stays Nothing and the table
                ' is skipped.
                tCell = tbl.Cell(1, 2)
            Catch ex As Exception

            End Try

            If Not tCell Is Nothing AndAlso tbl.Columns.Count > 1 AndAlso tbl.Cell(1, 2).Range.Text.ToLower.Contains("designer.") Then
                Dim str As String = tbl.Cell(1, 2).Range.Text
                ' Worked example: the text "Designer.Orders.Amount" has its first dot at 8, so
                ' index is 9. The last dot is at 15, so the substring of length 6 gives "orders".
                Dim index As Integer = str.IndexOf(".") + 1
                Dim tName As String = str.Substring(index, str.LastIndexOf(".") - index).ToLower
                Dim rel As Relationship = Nothing
                ' The child table is matched by lower-cased display name. When no relationship
                ' matches, rel stays Nothing and the built-in entity path below is used instead.
                For Each r As Relationship In PrimaryTable.Relationships
                    If r.ChildTable.DisplayName.ToLower = tName Then
                        rel = r
                        Exit For
                    End If
                Next

                Dim sortCol As String = ""
                Dim sortCol2 As String = ""


                Dim FieldsToAdd As New ArrayList
                ' VB evaluates the For upper bound once, so this check ends the loop after columns
                ' have been deleted. Example: 4 columns with column 2 hidden. Column 2 is deleted
                ' and i drops back to 1, so the loop reads the shifted column at 2 next. At i = 4
                ' the table has only 3 columns, and the loop exits.
                For i As Integer = 1 To tbl.Columns.Count
                    If i > tbl.Columns.Count Then
                        Exit For
                    End If

                    Dim HideColumn As Boolean = False
                    Dim FilterValue As String = ""

                    Dim val As String = tbl.Cell(1, i).Range.Text
                    ' Word ends a cell's Range.Text with a carriage return and the end-of-cell
                    ' character ChrW(7). Both are stripped so the name compares cleanly.
                    Dim FieldName As String = val.Substring(val.ToLower.LastIndexOf(".") + 1).Replace(ChrW(7), "").Replace(vbCr, "")
                    ' The ? split runs before the [h], [s] and [s2] checks, so those markers must
                    ' come before the ?. Example: Amount[s]?Total gives caption "Total", field
                    ' "Amount" and sort column "Amount".
                    If FieldName.Contains("?") Then
                        FilterValue = FieldName.Substring(FieldName.IndexOf("?") + 1)
                        FieldName = FieldName.Substring(0, FieldName.IndexOf("?"))
                    End If

                    If FieldName.Contains("[h]") Then
                        FieldName = FieldName.Replace("[h]", "")
                        HideColumn = True
                    End If
                    If FieldName.Contains("[s]") Then
                        FieldName = FieldName.Replace("[s]", "")
                        sortCol = FieldName
                    End If
                    If FieldName.Contains("[s2]") Then
                        FieldName = FieldName.Replace("[s2]", "")
                        sortCol2 = FieldName
                    End If

                    ' With no ? caption, the header shows the bare field name.
                    If FilterValue = "" Then
                        FilterValue = FieldName
                    End If

                    Dim addField As Boolean = False
                    If HideColumn = False Then
                        If Not rel Is Nothing Then
                            For Each Field As Field In rel.ChildTable.FieldDescriptors
                                ' Related-entity fields are skipped, so only fields that belong to
                                ' the child table itself can fill a column.
                                If Field.IsRelatedEntityField = False AndAlso Field.DisplayName = FieldName Then
                                    FieldsToAdd.Add(Field)
                                    addField = True
                                    Exit For
                                End If
                            Next
                        Else
                            For Each Field As Field In MetadataManager.ATM.ACTEntity(tName).FieldDescriptors
                                If Field.IsRelatedEntityField = False AndAlso Field.DisplayName = FieldName Then
                                    FieldsToAdd.Add(Field)
                                    addField = True
                                    Exit For
                                End If
                            Next

                        End If

                        ' Adding Nothing keeps FieldsToAdd aligned with the remaining columns. The
                        ' count-th column later gets the count-th entry, and columns that matched
                        ' no field stay blank.
                        If addField = False Then
                            FieldsToAdd.Add(Nothing)
                        End If

                        ' The marker text is replaced by the caption, so it does not appear in the
                        ' merged output.
                        tbl.Cell(1, i).Range.Text = FilterValue
                    Else
                        ' Hidden columns are removed from the table and add no entry to
                        ' FieldsToAdd, so the alignment still holds.
                        tbl.Columns(i).Delete()

                        i -= 1
                    End If
                Next

                ' Row 1 is the header. Data starts in row 2, which the template table itself is
                ' expected to provide.
                Dim curRow As Integer = 2

                Dim DataEnumerable As Object = Nothing
                If Not rel Is Nothing Then
                    If sortCol = "" Then
                        ' For relationship tables, zero, one or two sort columns are passed
                        ' through, chosen by which markers were found.
                        DataEnumerable = rel.GetChildRecords(Entity.ID.ToString)
                    ElseIf sortCol2 = "" Then
                        DataEnumerable = rel.GetChildRecords(Entity.ID.ToString, sortCol)
                    Else
                        DataEnumerable = rel.GetChildRecords(Entity.ID.ToString, sortCol, sortCol2)
                    End If
                Else
                    ' Built-in entity tables sort only by the [s] column, in ascending order. An
                    ' [s2] marker has no effect on this path.
                    Dim sort() As Act.Shared.Collections.SortCriteria = Nothing
                    If Not sortCol = "" Then
                        ReDim sort(0)
                        sort(0) = New Act.Shared.Collections.SortCriteria(MetadataManager.ATM.ACTEntity(tName).FieldDescriptor(sortCol).FieldDescriptor, System.ComponentModel.ListSortDirection.Ascending)
                    End If

                    ' Only these parent and child pairings produce data. Any other pairing, such
                    ' as a contact parent with an opportunity child or an opportunity parent,
                    ' leaves DataEnumerable as Nothing, and the table keeps only its rewritten
                    ' header.
                    Select Case PrimaryTable.EntityType
                        Case MetaDataManager.EntityTypes.Contact
                            Select Case tName
                                Case "company"
                                    ' A contact has one company, so the list is fetched by the
                                    ' contact's CompanyID.
                                    DataEnumerable = MetadataManager.ActFwk.Companies.GetCompaniesByID(sort, New Guid() {DirectCast(Entity, Act.Framework.Contacts.Contact).CompanyID})

                                Case "group"
                                    DataEnumerable = MetadataManager.ActFwk.Groups.GetGroupsByStaticContact(Entity, sort)

                                Case "opportunity"

                            End Select


                        Case MetaDataManager.EntityTypes.Company
                            Select Case tName
                                Case "contact"
                                    DataEnumerable = DirectCast(Entity, Act.Framework.Companies.Company).GetContacts(sort)

                                Case "opportunity"
                                    DataEnumerable = DirectCast(Entity, Act.Framework.Companies.Company).GetOpportunities(sort)

                            End Select

                        Case MetaDataManager.EntityTypes.Group
                            Select Case tName
                                Case "contact"
                                    DataEnumerable = DirectCast(Entity, Act.Framework.Groups.Group).GetContacts(sort)

                                Case "opportunity"
                                    DataEnumerable = DirectCast(Entity, Act.Framework.Groups.Group).GetOpportunities(sort)

                            End Select

                        Case MetaDataManager.EntityTypes.Opportunity

                    End Select
                End If


                If Not DataEnumerable Is Nothing Then
                    For Each relEntity As Act.Framework.MutableEntities.MutableEntity In DataEnumerable
                        ' Count is read late-bound from whatever collection was returned. One row
                        ' is appended for every record except the last, so n records fill rows 2
                        ' to n+1. Example with 3 records: rows are added while writing records 1
                        ' and 2, and rows 2, 3 and 4 are filled.
                        If curRow - 1 < DataEnumerable.Count Then
                            tbl.Rows.Add()
                        End If

                        Dim count As Integer = 1
                        For Each fld As Field In FieldsToAdd
                            If Not fld Is Nothing Then
                                ' False, because the value goes straight into a Word cell and
                                ' needs no Excel text prefix.
                                Dim value As String = GetWordFormattedValue(fld, relEntity, False)
                                If String.IsNullOrEmpty(value) Then
                                    value = ""
                                End If
                                tbl.Cell(curRow, count).Range.Text = value
                            End If

                            count += 1
                        Next

                        curRow += 1
                    Next
                End If
            End If

        Next

    End Sub

    ''' <summary>
    ''' Formats a field value by its Act field type. Numbers and currency use the field's decimal
    ''' places, and dates and times use the current culture's short formats. Values that do not
    ''' parse become an empty string rather than raw text. Other types are passed through,
    ''' optionally with a leading apostrophe, which Excel treats as a marker that the cell holds
    ''' text.
    ''' </summary>
    Private Function GetWordFormattedValue(ByVal Field As Field, ByVal Entity As Act.Framework.MutableEntities.MutableEntity, ByVal InsertApostropheBeforeStrings As Boolean) As String
        Dim value As String = Field.GetValue(Entity)

        If value Is Nothing Then
            value = ""
        End If

        ' The field type is cast to the manager's enum, so only the values listed below get
        ' special formatting.
        Select Case CType(Field.ACTFieldType, MetaDataManager.FieldDataTypes)
            Case MetaDataManager.FieldDataTypes.Decimal, MetaDataManager.FieldDataTypes.Number
                value = FormatNumber(Field, value)

            Case MetaDataManager.FieldDataTypes.Currency
                value = FormatCurrency(Field, value)

            Case MetaDataManager.FieldDataTypes.Date
                Dim x As Date
                If Not Date.TryParse(value, x) Then
                    value = ""
                Else
                    value = x.ToShortDateString
                End If

            Case MetaDataManager.FieldDataTypes.DateTime
                Dim x As Date
                If Not Date.TryParse(value, x) Then
                    value = ""
                Else
                    value = x.ToShortDateString & " " & x.ToShortTimeString
                End If

            Case MetaDataManager.FieldDataTypes.Time
                Dim x As Date
                If Not Date.TryParse(value, x) Then
                    value = ""
                Else
                    value = x.ToShortTimeString
                End If

            Case Else

                ' IIf returns Object, so CStr is needed before the apostrophe is joined onto the
                ' format string.
                value = String.Format(CStr(IIf(InsertApostropheBeforeStrings, "'", "")) & "{0}", value)


        End Select

        Return value
    End Function

    ''' <summary>
    ''' Inside this class, unqualified FormatCurrency calls resolve to this method, not the Visual
    ''' Basic library function. The symbol's position follows the culture's CurrencyPositivePattern:
    ''' 0 is $n, 1 is n$, 2 is $ n and 3 is n $. Any other pattern returns the input unchanged.
    ''' </summary>
    Private Function FormatCurrency(ByVal Field As Field, ByVal Value As String) As String
        If Not Microsoft.VisualBasic.IsNumeric(Value) Then
            Return ""
        End If

        Dim dValue As Decimal = Nothing
        If Decimal.TryParse(Value, dValue) Then
            Dim info As System.Globalization.NumberFormatInfo = System.Globalization.NumberFormatInfo.CurrentInfo
            If info.CurrencyPositivePattern = 0 Then
                ' "#,##0." is 6 characters long, so padding to 6 plus PrecisionRight adds one zero
                ' per decimal place. Example: PrecisionRight 2 and symbol $ give "$#,##0.00", so
                ' 1234.5 becomes $1,234.50.
                Return Format(CDec(Value), info.CurrencySymbol & "#,##0.".PadRight(6 + Field.PrecisionRight, "0"))
            ElseIf info.CurrencyPositivePattern = 1 Then
                Return Format(CDec(Value), "#,##0.".PadRight(6 + Field.PrecisionRight, "0") & info.CurrencySymbol)
            ElseIf info.CurrencyPositivePattern = 2 Then
                ' The leading space makes this pattern 7 characters long, so the pad length starts
                ' at 7 to add the same number of zeros.
                Return Format(CDec(Value), info.CurrencySymbol & " #,##0.".PadRight(7 + Field.PrecisionRight, "0"))
            ElseIf info.CurrencyPositivePattern = 3 Then
                Return Format(CDec(Value), "#,##0.".PadRight(6 + Field.PrecisionRight, "0") & " " & info.CurrencySymbol)
            Else
                Return Value
            End If

        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Uses the same padding rule as FormatCurrency without a symbol. Example: PrecisionRight 1
    ''' turns 1234.56 into "1,234.6". Text that is not numeric returns an empty string.
    ''' </summary>
    Private Function FormatNumber(ByVal Field As Field, ByVal Value As String) As String
        If Not Microsoft.VisualBasic.IsNumeric(Value) Then
            Return ""
        End If

        Dim dValue As Decimal = Nothing
        If Decimal.TryParse(Value, dValue) Then
            Return Format(dValue, "#,##0.".PadRight(6 + Field.PrecisionRight, "0"))
        Else
            Return ""
        End If

    End Function
    ''' <summary>
    ''' Builds the merge data workbook. Row 1 holds every merge-field name the template uses that
    ''' this code can produce, in a fixed order: primary table fields, then My__, Contact__,
    ''' Company__ and Group__. Each record then gets a row whose cells are written in the same
    ''' order. Columns are positional, so the header loops and the row-filling code must visit
    ''' fields identically. The range is named Sheet4 and saved in the Excel workbook format. The
    ''' return value is True when at least one column was written.
    ''' </summary>
    Private Function CreateMailMergeDataFile(ByVal FileName As String, ByVal Records As ArrayList, ByVal Table As ACTEntity, ByVal WordApp As Word.Application, ByVal ParentDocument As Word._Document) As Boolean
        Dim USformat As New Globalization.CultureInfo("en-US")
        Dim originalFormat As System.Globalization.CultureInfo = Thread.CurrentThread.CurrentCulture

        Dim excelConfig As Configuration = ConfigurationManager.OpenExeConfiguration(System.Reflection.Assembly.GetExecutingAssembly.Location)
        ' Only the exact setting value "True" switches the thread to en-US while the workbook is
        ' built. The original culture is put back before the no-fields throw and before the normal
        ' return.
        If excelConfig.AppSettings.Settings("ForceUSOffice").Value = "True" Then
            Thread.CurrentThread.CurrentCulture = USformat
        End If

        Dim ExcelApp As Excel.Application = New Excel.Application
        Dim wb As Excel.Workbook = ExcelApp.Workbooks.Add
        Dim ws As Excel.Worksheet = wb.Worksheets.Add

        Dim Fields As New ArrayList
        ' Merge field names are read from the field codes. Example: " MERGEFIELD
        ' Primary__First_Name " becomes "Primary__First_Name" after the keyword is removed and the
        ' text is trimmed.
        For Each f As Microsoft.Office.Interop.Word.MailMergeField In ParentDocument.MailMerge.Fields
            Fields.Add(Trim(f.Code.Text.Replace("MERGEFIELD ", "")))
        Next

        Dim index As Integer = 1

        For Each fd As Field In Table.FieldDescriptors
            Dim FieldName As String
            If Not fd.IsRelatedEntityField Then
                ' Example: "Due Date" becomes Primary__Due_Date, "P&L" becomes Primary__P_L and
                ' "Re-Order" becomes Primary__ReOrder.
                FieldName = "Primary__" & fd.DisplayName.Replace(" ", "_").Replace("-", "").Replace("&", "_").Replace("/", "")
            Else
                ' Related-entity fields use the relationship's child table field name as their
                ' prefix instead of Primary.
                FieldName = (CType(fd.FieldDescriptor, RelatedEntityFieldDescriptor).Relationship.ChildTableFieldName & "__" & fd.DisplayName).Replace(" ", "_").Replace("-", "").Replace("&", "_").Replace("/", "")
            End If

            If Fields.Contains(FieldName) Then
                CType(ws.Cells(1, index), Excel.Range).Value = FieldName
                index += 1
            End If
        Next

        ' This counts the template's merge fields, not the matches. A template whose fields match
        ' nothing here still goes on, leaving index at 1 unless later loops match.
        If Fields.Count = 0 Then
            wb.Close(False)
            ExcelApp.Quit()

            ' Posted after Quit, using the handle read from the Excel application object.
            PostMessage(ExcelApp.Hwnd, WM_QUIT, 0, 0)
            Thread.CurrentThread.CurrentCulture = originalFormat

            Throw New Exception("There are no fields to merge")
        End If

        ' My__ columns stand for fields of the current user's contact record.
        For Each fd As Act.Framework.Contacts.ContactFieldDescriptor In MetadataManager.ActFwk.Contacts.GetContactFieldDescriptors()
            Dim FieldName As String = "My__" & fd.DisplayName.Replace(" ", "_").Replace("-", "").Replace("&", "_").Replace("/", "")

            If Fields.Contains(FieldName) Then
                CType(ws.Cells(1, index), Excel.Range).Value = FieldName
                index += 1
            End If
        Next

        For Each fd As Act.Framework.Contacts.ContactFieldDescriptor In MetadataManager.ActFwk.Contacts.GetContactFieldDescriptors()
            Dim FieldName As String = "Contact__" & fd.DisplayName.Replace(" ", "_").Replace("-", "").Replace("&", "_").Replace("/", "")

            If Fields.Contains(FieldName) Then
                CType(ws.Cells(1, index), Excel.Range).Value = FieldName
                index += 1
            End If
        Next

        For Each fd As Act.Framework.Companies.CompanyFieldDescriptor In MetadataManager.ActFwk.Companies.GetCompanyFieldDescriptors()
            Dim FieldName As String = "Company__" & fd.DisplayName.Replace(" ", "_").Replace("-", "").Replace("&", "_").Replace("/", "")

            If Fields.Contains(FieldName) Then
                CType(ws.Cells(1, index), Excel.Range).Value = FieldName
                index += 1
            End If
        Next

        For Each fd As Act.Framework.Groups.GroupFieldDescriptor In MetadataManager.ActFwk.Groups.GetGroupFieldDescriptors()
            Dim FieldName As String = "Group__" & fd.DisplayName.Replace(" ", "_").Replace("-", "").Replace("&", "_").Replace("/", "")

            If Fields.Contains(FieldName) Then
                CType(ws.Cells(1, index), Excel.Range).Value = FieldName
                index += 1
            End If
        Next


        ' Data rows start at row 2, below the header. The column index restarts at 1 for each
        ' record.
        Dim RecordIndex As Integer = 2
        For Each rec As Object In Records
            index = 1

            Dim values As New ArrayList

            For Each fd As Field In Table.FieldDescriptors
                Dim FieldName As String
                If Not fd.IsRelatedEntityField Then
                    FieldName = "Primary__" & fd.DisplayName.Replace(" ", "_").Replace("-", "").Replace("&", "_").Replace("/", "")
                Else
                    FieldName = (CType(fd.FieldDescriptor, RelatedEntityFieldDescriptor).Relationship.ChildTableFieldName & "__" & fd.DisplayName).Replace(" ", "_").Replace("-", "").Replace("&", "_").Replace("/", "")
                End If

                If Fields.Contains(FieldName) Then
                    ' Setting the text format before writing keeps Excel from converting formatted
                    ' numbers, currency or dates back into values of its own.
                    CType(ws.Cells(RecordIndex, index), Excel.Range).NumberFormat = "@"

                    Dim value As Object = GetWordFormattedValue(fd, rec, True)
                    If Not value Is Nothing Then
                        CType(ws.Cells(RecordIndex, index), Excel.Range).Value = value.ToString
                    Else
                        CType(ws.Cells(RecordIndex, index), Excel.Range).Value = ""
                    End If

                    index += 1
                End If

            Next

            Dim CurrentUserContact As Act.Framework.Contacts.Contact = MetadataManager.ActFwk.CurrentUser.Contact
            ' FillData advances index by reference, so each following call writes into the next
            ' free column of the same row.
            FillData(Fields, "My__", ws, rec, RecordIndex, index, MetadataManager.ActFwk.Contacts.GetContactAsContactList(CurrentUserContact), MetadataManager.ATM(MetaDataManager.EntityTypes.Contact).FieldDescriptors)
            If Table.EntityType = MetaDataManager.EntityTypes.CustomEntity Then
                ' For custom entities, the first linked contact, company and group supply the
                ' Contact__, Company__ and Group__ values.
                FillData(Fields, "Contact__", ws, rec, RecordIndex, index, rec.GetContacts(Nothing), MetadataManager.ATM(MetaDataManager.EntityTypes.Contact).FieldDescriptors)
                FillData(Fields, "Company__", ws, rec, RecordIndex, index, rec.GetCompanies(Nothing), MetadataManager.ATM(MetaDataManager.EntityTypes.Company).FieldDescriptors)
                FillData(Fields, "Group__", ws, rec, RecordIndex, index, rec.GetGroups(Nothing), MetadataManager.ATM(MetaDataManager.EntityTypes.Group).FieldDescriptors)
            ElseIf Table.EntityType = MetaDataManager.EntityTypes.Contact Then
                ' For contact tables, Contact__ values come through FillData2 from the Records
                ' list, while Company__ and Group__ come from the contact's company and static
                ' groups.
                FillData2(Fields, "Contact__", ws, rec, RecordIndex, index, Records, MetadataManager.ATM(MetaDataManager.EntityTypes.Contact).FieldDescriptors)
                FillData(Fields, "Company__", ws, rec, RecordIndex, index, MetadataManager.ActFwk.Companies.GetCompaniesByID(Nothing, New Guid() {DirectCast(rec, Act.Framework.Contacts.Contact).CompanyID}), MetadataManager.ATM(MetaDataManager.EntityTypes.Company).FieldDescriptors)
                FillData(Fields, "Group__", ws, rec, RecordIndex, index, MetadataManager.ActFwk.Groups.GetGroupsByStaticContact(DirectCast(rec, Act.Framework.Contacts.Contact), Nothing), MetadataManager.ATM(MetaDataManager.EntityTypes.Group).FieldDescriptors)
            ElseIf Table.EntityType = MetaDataManager.EntityTypes.Company Then
                FillData2(Fields, "Company__", ws, rec, RecordIndex, index, Records, MetadataManager.ATM(MetaDataManager.EntityTypes.Company).FieldDescriptors)
            ElseIf Table.EntityType = MetaDataManager.EntityTypes.Group Then
                FillData2(Fields, "Group__", ws, rec, RecordIndex, index, Records, MetadataManager.ATM(MetaDataManager.EntityTypes.Group).FieldDescriptors)
            ElseIf Table.EntityType = MetaDataManager.EntityTypes.Opportunity Then

            End If

            RecordIndex += 1
        Next

        ' The name covers the header row plus one row per record, up to the last column written.
        ' Example: 2 records and 5 columns give index 6, so the range is A1:E3.
        Dim MergeFlag As Boolean = False
        If index > 1 Then
            ws.Range(ws.Cells(1, 1), ws.Cells(Records.Count + 1, index - 1)).Name = "Sheet4"
            MergeFlag = True
        End If


        ' Turning off alerts stops Excel from showing prompts during the save that would block the
        ' COM call.
        ExcelApp.DisplayAlerts = False
        wb.SaveAs(FileName, Excel.XlFileFormat.xlWorkbookNormal, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value, Excel.XlSaveAsAccessMode.xlNoChange, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value)
        wb.Close(False)
        ExcelApp.Quit()

        PostMessage(ExcelApp.Hwnd, WM_QUIT, 0, 0)
        Thread.CurrentThread.CurrentCulture = originalFormat

        Return MergeFlag
    End Function

    ''' <summary>
    ''' Writes the Prefix-named columns of one row from the first entity in Entities, using only
    ''' descriptors whose built name appears in the template. With a null or empty list, the same
    ''' columns are written as blanks so later columns keep their positions. Count is shared by
    ''' reference with the caller. Any exception is logged and swallowed, and Count keeps the value
    ''' it had reached.
    ''' </summary>
    Private Sub FillData(ByVal FieldNames As ArrayList, ByVal Prefix As String, ByVal ws As Excel.Worksheet, ByVal CSE As Act.Framework.MutableEntities.MutableEntity, ByRef RowCount As Integer, ByRef Count As Integer, ByVal Entities As Act.Framework.Entities.EntityList, ByVal FDs As List(Of Field))
        Try
            If Not Entities Is Nothing AndAlso Entities.Count > 0 Then
                ' Only the first entity in the list is used, even when a record has several
                ' related contacts, companies or groups.
                Dim Entity As Act.Framework.Entities.Entity = Entities.GetEntity(0)
                For Each fd As Field In FDs
                    Dim FieldName As String = Prefix & fd.DisplayName.Replace(" ", "_").Replace("-", "").Replace("&", "_").Replace("/", "")

                    If FieldNames.Contains(FieldName) Then
                        Dim value As Object = GetWordFormattedValue(fd, Entity, True)
                        If value Is Nothing Then
                            value = ""
                        End If

                        CType(ws.Cells(RowCount, Count), Excel.Range).NumberFormat = "@"
                        CType(ws.Cells(RowCount, Count), Excel.Range).Value = value
                        Count += 1
                    End If
                Next
            Else
                For Each fd As Field In FDs
                    Dim FieldName As String = Prefix & fd.DisplayName.Replace(" ", "_").Replace("-", "").Replace("&", "_").Replace("/", "")

                    If FieldNames.Contains(FieldName) Then
                        CType(ws.Cells(RowCount, Count), Excel.Range).Value = ""
                        Count += 1
                    End If
                Next
            End If

        Catch ex As Exception
            Log.WriteToLog("Error merging data", ex, Log.DiagnosticLevel.ErrorLog)
        End Try
    End Sub

    ''' <summary>
    ''' Same as FillData, but takes entities from an ArrayList.
    ''' </summary>
    Private Sub FillData2(ByVal FieldNames As ArrayList, ByVal Prefix As String, ByVal ws As Excel.Worksheet, ByVal CSE As Act.Framework.MutableEntities.MutableEntity, ByRef RowCount As Integer, ByRef Count As Integer, ByVal Entities As ArrayList, ByVal FDs As List(Of Field))
        ' Only item 0 of Entities is read, whichever row is being written.
        Try
            If Not Entities Is Nothing AndAlso Entities.Count > 0 Then
                Dim Entity As Act.Framework.Entities.Entity = CType(Entities.Item(0), Act.Framework.Entities.Entity)
                For Each fd As Field In FDs
                    Dim FieldName As String = Prefix & fd.DisplayName.Replace(" ", "_").Replace("-", "").Replace("&", "_").Replace("/", "")

                    If FieldNames.Contains(FieldName) Then
                        Dim value As Object = GetWordFormattedValue(fd, Entity, True)
                        If value Is Nothing Then
                            value = ""
                        End If

                        CType(ws.Cells(RowCount, Count), Excel.Range).NumberFormat = "@"
                        CType(ws.Cells(RowCount, Count), Excel.Range).Value = value
                        Count += 1
                    End If
                Next
            Else
                For Each fd As Field In FDs
                    Dim FieldName As String = Prefix & fd.DisplayName.Replace(" ", "_")

                    If FieldNames.Contains(FieldName) Then
                        CType(ws.Cells(RowCount, Count), Excel.Range).Value = ""
                        Count += 1
                    End If
                Next
            End If

        Catch ex As Exception
            Log.WriteToLog("Error merging data", ex, Log.DiagnosticLevel.ErrorLog)
        End Try
    End Sub

    ''' <summary>
    ''' Upgrades a template. Templates with no mail-merge fields have their DOCVARIABLE fields whose
    ''' result contains ":" rebuilt as merge fields. Example: "[Contact:First Name]" becomes
    ''' Contact__First_Name. Templates that already have merge fields only get their field codes
    ''' passed through the same character clean-up used when the workbook headers are built.
    ''' ShowNotice controls only the warning message.
    ''' </summary>
    Private Sub UpdateOldTemplate(ByVal doc As Word.Document, ByVal ShowNotice As Boolean)
        If doc.MailMerge.Fields.Count = 0 Then
            'This mailmerge document was created with the old code.
            If ShowNotice Then
                MsgBox("This template is currently saved in an old format.  When you save it, older versions of WelvoVia Designer will not be able to use this template anymore.  If you do not want to continue, then close without saving.", MsgBoxStyle.Information)
            End If

            For Each mField As Word.MailMergeField In doc.MailMerge.Fields
                mField.Code.Delete()
            Next

            Dim replacements As New Hashtable

            For fldIndex As Integer = doc.Fields.Count To 1 Step -1
                Dim fld As Word.Field = doc.Fields(fldIndex)
                If fld.Type = Word.WdFieldType.wdFieldDocVariable Then
                    If fld.Result.Text.Contains(":") Then
                        Dim value As String = fld.Result.Text.ToString
                        ' The start and end positions are taken before deletion so that a fresh
                        ' range can be built at the same spot to hold the new merge field.
                        Dim tRange As Word.Range = fld.Result
                        Dim iStart As Integer = tRange.Start
                        Dim iEnd As Integer = tRange.End

                        value = value.Replace(":", "__").Replace("«", "").Replace("»", "").Replace("[", "").Replace("]", "").Replace(" ", "_").Replace("-", "").Replace("&", "_").Replace("/", "")
                        ' The ranges are collected first and the merge fields are added after
                        ' the loop, which runs backwards so a deleted field skips no other.
                        replacements.Add(doc.Range(iStart, iEnd), value)

                        fld.Result.Delete()
                        fld.Delete()
                    End If
                End If
            Next

            ' The new merge fields are inserted only after every old field has been removed.
            If replacements.Count > 0 Then
                For Each key As Word.Range In replacements.Keys
                    doc.MailMerge.Fields.Add(key, replacements.Item(key))

                Next
            End If

        Else
            ' Hyphens and slashes are dropped and ampersands become underscores, matching the
            ' header names CreateMailMergeDataFile writes.
            For Each mField As Word.MailMergeField In doc.MailMerge.Fields
                mField.Code.Text = mField.Code.Text.Replace("-", "").Replace("&", "_").Replace("/", "")
            Next

        End If

    End Sub


    ''' <summary>
    ''' While this flag is False, Word is not allowed to close a document through
    ''' WordDocBeforeClose.
    ''' </summary>
    Private WordOkToClose As Boolean
    ''' <summary>
    ''' When closing is not allowed, it is cancelled. The Normal template is flagged as saved, and
    ''' the FieldList form is closed with an OK result.
    ''' </summary>
    Private Sub WordDocBeforeClose(ByVal Doc As Microsoft.Office.Interop.Word.Document, ByRef Cancel As Boolean)
        If Not WordOkToClose Then
            Doc.Application.NormalTemplate.Saved = True
            FieldList.DialogResult = Windows.Forms.DialogResult.OK
            FieldList.Close()
            Cancel = True
        End If
    End Sub

    Private FieldList As Form


    ''' <summary>
    ''' A template counts as an Act template when any field code contains "[ACTFIELD]". The check is
    ''' case-sensitive and stops at the first hit.
    ''' </summary>
    Private Function IsACTTemplate(ByVal doc As Word.Document) As Boolean
        For Each f As Word.Field In doc.Fields
            If f.Code.Text.Contains("[ACTFIELD]") Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Word sends form letters to a new document. Any other value, including Email, runs an e-mail
    ''' merge.
    ''' </summary>
    Public Enum MergeTypes As Integer
        Word = 0
        Email = 1
    End Enum
End Class
