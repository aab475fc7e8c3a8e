Imports System.IO

''' <summary>Imports the tables, fields, screens, layouts and templates of a .draravan.xml schema file.</summary>
Public Class ImportSchema
    Private ReadOnly MetadataManager As MetaDataManager
    Private ReadOnly Helper As SchemaImportHelper
    Private Imported As Boolean

    Public Sub New(ByVal MetadataManager As MetaDataManager)
        InitializeComponent()
        Me.MetadataManager = MetadataManager
        Helper = New SchemaImportHelper(MetadataManager)
        Helper.lstLogs = lstLog
    End Sub

    ''' <summary>The schema file to import.</summary>
    Public Property ImportFile As String
        Get
            Return txtFile.Text
        End Get
        Set(ByVal value As String)
            txtFile.Text = value
        End Set
    End Property

    ''' <summary>Lists the tables, layouts and templates of the chosen file, all checked.</summary>
    Private Sub txtFile_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtFile.TextChanged
        chkTables.Items.Clear()
        chkFiles.Items.Clear()
        If Not File.Exists(txtFile.Text) Then Return
        Helper.GetMetaData(txtFile.Text)
        For Each t As SchemaImportHelper.MetaTable In Helper.MetaTables
            chkTables.Items.Add(t, True)
        Next
        For Each l As SchemaImportHelper.MetaLayout In Helper.MetaLayouts
            chkFiles.Items.Add(l, True)
        Next
        For Each t As SchemaImportHelper.MetaTemplate In Helper.MetaTemplates
            chkFiles.Items.Add(t, True)
        Next
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBrowse.Click
        Dim ofd As New OpenFileDialog
        ofd.Filter = "(*.draravan.xml)|*.draravan.xml"
        If ofd.ShowDialog(Me) = DialogResult.OK Then txtFile.Text = ofd.FileName
    End Sub

    ''' <summary>
    ''' Creates the checked tables and fields, writes the checked layouts and templates, then adds the
    ''' file's screens, relationships and calculations; the log stays up until OK is pressed again.
    ''' </summary>
    Protected Overrides Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs)
        If Imported Then
            MyBase.btnOK_Click(sender, e)
            Return
        End If
        ' None keeps the modal dialog open: for a file to be chosen, or to read the log.
        DialogResult = DialogResult.None
        If chkTables.Items.Count = 0 AndAlso chkFiles.Items.Count = 0 Then
            MsgBox("Choose a schema file to import.", MsgBoxStyle.Information)
            Return
        End If
        Dim layouts As New ArrayList
        Dim templates As New ArrayList
        For Each item As Object In chkFiles.CheckedItems
            If TypeOf item Is SchemaImportHelper.MetaLayout Then layouts.Add(item) Else templates.Add(item)
        Next
        Cursor = Cursors.WaitCursor
        Helper.CreateSchema(New ArrayList(chkTables.CheckedItems), layouts, templates)
        Helper.CreateDesignerMetadata(txtFile.Text)
        Cursor = Cursors.Default
        Imported = True
        btnOK.Text = "Close"
        ShowCancelButton = False
    End Sub
End Class
