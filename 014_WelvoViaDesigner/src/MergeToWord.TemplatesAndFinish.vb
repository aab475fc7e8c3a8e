Imports System.IO
Imports Microsoft.Office.Interop

''' <summary>The template editing and the end of a merge (the rest of MergeToWord).</summary>
Partial Public Class MergeToWord

    ''' <summary>
    ''' Opens a template in Word (a new one, or one chosen from the workgroup's Templates folder)
    ''' with the toolbar that inserts the table's merge fields. Closing the toolbar with its save
    ''' button (or closing the document in Word) saves the template, a new one under the name the
    ''' user gives, and closes Word.
    ''' </summary>
    Public Sub EditTemplate(ByVal IsNew As Boolean, ByVal Entity As ACTEntity)
        EditTemplate(IsNew, Function(doc) New MergeWordToolbar(Entity, doc))
    End Sub

    ''' <summary>EditTemplate with the toolbar that Toolbar makes for the document (LLMergeToWord's own).</summary>
    Friend Sub EditTemplate(ByVal IsNew As Boolean, ByVal Toolbar As Func(Of Word.Document, Form))
        If Not MetadataManager.ContainsFeature(Globals.Features.MergeToWord) Then
            Globals.FeatureNotAvailable()
            Exit Sub
        End If

        Dim TemplateFolder As String = MetadataManager.ActFwk.SupplementalFileManager.Workgroup.Path & "\Templates"
        Dim TemplateName As String = ""
        If Not IsNew Then
            Dim ofd As New OpenFileDialog With {.Filter = "{(*.adtd)}|*.adtd", .InitialDirectory = TemplateFolder}
            If ofd.ShowDialog() <> DialogResult.OK Then Exit Sub
            TemplateName = ofd.FileName
        End If

        Dim exc As New Word.Application
        Dim doc As Word.Document
        If IsNew Then
            doc = exc.Documents.Add()
        Else
            doc = exc.Documents.Open(TemplateName)
            If Path.GetExtension(TemplateName) = ".adt" Then UpdateOldTemplate(doc, True)
        End If
        AddHandler exc.DocumentBeforeClose, AddressOf WordDocBeforeClose
        exc.Visible = True

        FieldList = Toolbar(doc)
        If FieldList.ShowDialog() = DialogResult.OK Then
            If String.IsNullOrEmpty(TemplateName) Then
                Dim sfd As New SaveFileDialog With {.Filter = "{(*.adtd)}|*.adtd", .DefaultExt = "adtd", .InitialDirectory = TemplateFolder}
                If sfd.ShowDialog() = DialogResult.OK Then TemplateName = sfd.FileName
            End If
            If Not String.IsNullOrEmpty(TemplateName) Then doc.SaveAs(TemplateName)
        End If

        WordOkToClose = True
        doc.Close(False)
        exc.NormalTemplate.Saved = True
        exc.Quit()
    End Sub

    ''' <summary>
    ''' Runs the merge, saves the result under SavedDocFileName when one is given, shows Word
    ''' (unless the merge went to e-mail or to a saved file, when Word quits) and deletes the
    ''' temporary data file. Printing the shown result asks whether to record histories.
    ''' </summary>
    Friend Sub FinishMerge(ByVal exc As Word.Application, ByVal doc As Word.Document, ByVal DataFile As String, ByVal SavedDocFileName As String, ByVal IsEmailOrSave As Boolean)
        AddHandler exc.DocumentBeforePrint, AddressOf exc_DocumentBeforePrint
        doc.MailMerge.Execute()
        Dim result As Word.Document = exc.ActiveDocument
        If Not String.IsNullOrEmpty(SavedDocFileName) AndAlso result IsNot doc Then result.SaveAs(SavedDocFileName)
        doc.Close(False)
        If IsEmailOrSave Then
            exc.NormalTemplate.Saved = True
            exc.Quit()
        Else
            exc.Visible = True
        End If
        Try
            File.Delete(DataFile)
        Catch ex As IOException
            Log.WriteToLog("The temporary data file could not be deleted: " & DataFile, ex, Log.DiagnosticLevel.WarningLog)
        End Try
    End Sub

End Class
