Imports System.IO
Imports Microsoft.Office.Interop

''' <summary>The template editing and the end of a merge (the rest of MergeToWord).</summary>
Partial Public Class MergeToWord

    ''' <summary>
    ''' Opens a template in Word (a new one, or one chosen from the workgroup's Templates folder)
    ''' with the toolbar that inserts the table's merge fields.
    ''' </summary>
    Public Sub EditTemplate(ByVal IsNew As Boolean, ByVal Entity As ACTEntity)
        If Not MetadataManager.ContainsFeature(Globals.Features.MergeToWord) Then
            Globals.FeatureNotAvailable()
            Exit Sub
        End If

        Dim exc As New Word.Application
        Dim doc As Word.Document
        If IsNew Then
            doc = exc.Documents.Add()
        Else
            Dim ofd As New OpenFileDialog With {.Filter = "{(*.adtd)}|*.adtd", .InitialDirectory = MetadataManager.ActFwk.SupplementalFileManager.Workgroup.Path & "\Templates"}
            If ofd.ShowDialog() <> DialogResult.OK Then Exit Sub
            doc = exc.Documents.Open(ofd.FileName)
            If Path.GetExtension(ofd.FileName) = ".adt" Then UpdateOldTemplate(doc, True)
        End If
        exc.Visible = True

        Dim toolbar As New MergeWordToolbar(Entity, doc)
        FieldList = toolbar
        toolbar.TopMost = True
        toolbar.Show()
    End Sub

    ''' <summary>
    ''' Runs the merge, saves the result under SavedDocFileName when one is given, shows Word and
    ''' deletes the temporary data file.
    ''' </summary>
    Private Sub FinishMerge(ByVal exc As Word.Application, ByVal doc As Word.Document, ByVal DataFile As String, ByVal SavedDocFileName As String, ByVal IsEmailOrSave As Boolean)
        doc.MailMerge.Execute()
        Dim result As Word.Document = exc.ActiveDocument
        If Not String.IsNullOrEmpty(SavedDocFileName) AndAlso result IsNot Nothing Then result.SaveAs(SavedDocFileName)
        doc.Close(False)
        If Not IsEmailOrSave Then exc.Visible = True
        Try
            File.Delete(DataFile)
        Catch ex As IOException
            Log.WriteToLog("The temporary data file could not be deleted: " & DataFile, ex, Log.DiagnosticLevel.WarningLog)
        End Try
    End Sub

End Class
