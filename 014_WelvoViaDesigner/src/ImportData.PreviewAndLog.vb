' Loads source data into a preview grid and feeds the import helper's log, progress and per-record
' result events to the import log form. Preview reads either a CSV file or an OLE DB select into
' IH.DataSet, then binds its first table to grdPreview. Each log message goes both to a capped
' list box and to swLog, which must be open before the helper raises events. The record counters
' carry over between imported events, and the summary label is rebuilt from them each time.
Imports System.ComponentModel
Imports System.Net.Mail
Imports System.IO
Imports System.Web
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win
Imports System.Data.OleDb
Imports Infragistics.Win.UltraWinTree
Imports Microsoft.VisualBasic.FileIO
Imports Act.Framework.ComponentModel.Core
Imports Act.Framework.ComponentModel.Runtime

Partial Public Class ImportData
    Inherits BaseDialog

#Region "Flow Layout Panel Columns"

    ''' <summary>
    ''' A read-only descriptor that returns an empty string for any component and shows as "*None".
    ''' Setting and resetting a value have no effect.
    ''' </summary>
    Private Class NonePropertyDescriptor
        Inherits PropertyDescriptor

        Public Sub New()
            ' The internal name "-None" differs from the displayed "*None". No attributes are
            ' passed.
            MyBase.New("-None", Nothing)
        End Sub

        Public Overloads Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overloads Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(Object)
            End Get
        End Property

        Public Overloads Overrides ReadOnly Property DisplayName() As String
            Get
                Return "*None"
            End Get
        End Property

        Public Overloads Overrides Function GetValue(ByVal component As Object) As Object
            Return ""
        End Function

        Public Overloads Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overloads Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(Object)
            End Get
        End Property

        Public Overloads Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overloads Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

        End Sub

        Public Overloads Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides Function ToString() As String
            ' Lists that display items through ToString show "*None" rather than the type name.
            Return Me.DisplayName
        End Function
    End Class


#End Region

    Private Sub btnPreview_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPreview.Click
        Try
            If optCSV.Checked Then
                ' Trim rejects a path made only of spaces before any read is tried.
                If Trim(txtSourceFile.Text) = "" Then
                    MsgBox("You must select a valid file")
                    Exit Sub
                End If
                IH.DataSet = IH.ReadCSVintoDataSet(txtSourceFile.Text)
                ' Only the file name goes in the title, so C:\data\leads.csv shows as "Import:
                ' leads.csv".
                Me.Text = "Import: " & System.IO.Path.GetFileName(txtSourceFile.Text)
            Else
                Try
                    ' A malformed connection string throws ArgumentException here, and only its
                    ' message is shown. Fill opens and closes the connection itself. Mono has no OLE DB;
                    ' an OleDb object made there ends the program when it is finalized.
                    IH.DataSet = New DataSet
                    ' The generic handler below catches this and shows its message with the data
                    ' source prefix.
                    If Type.GetType("Mono.Runtime") IsNot Nothing Then Throw New PlatformNotSupportedException()
                    Dim clnConnection As New OleDbConnection(txtConnectionString.Text)
                    Dim oddaOLE As New OleDbDataAdapter(txtSelectStatement.Text, clnConnection)
                    Try
                        ' A fresh DataSet means a failed Fill leaves no tables behind from an
                        ' earlier preview.
                        IH.DataSet = New DataSet
                        oddaOLE.Fill(IH.DataSet)
                    Catch exp As Exception
                        MsgBox("Invalid data source or select statement.  " & exp.Message)
                        Me.NextTab = tabMain.SelectedTab
                    End Try
                Catch exp As ArgumentException
                    MsgBox(exp.Message)
                Catch exp As Exception
                    MsgBox("Invalid data source or select statement.  " & exp.Message)
                End Try
            End If

            ' This runs even after a load error. If the DataSet then has no table, Tables(0)
            ' throws and the outer handler logs the error instead of binding.
            grdPreview.EditMode = DataGridViewEditMode.EditProgrammatically
            grdPreview.AutoGenerateColumns = True
            grdPreview.DataSource = IH.DataSet.Tables(0)
            ' The row count replaces the button caption, so 250 rows reads "(250)".
            btnPreview.Text = "(" & IH.DataSet.Tables(0).Rows.Count & ")"

        Catch ex As Exception
            Log.WriteToLog("There was an error previewing your data.  If the data cannot be previewed, then it probably cannot be imported.  " & ex.Message, ex, Log.DiagnosticLevel.ErrorLog)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub IH_LogRecorded(ByVal sender As Object, ByVal e As ImportHelper.LogRecordedEventArgs)
        ' The oldest entry is dropped once the count passes 10000. At 10001 items, one is removed
        ' and one is added, so the list never grows past 10001.
        If frmImportLog.lstLog.Items.Count > 10000 Then
            frmImportLog.lstLog.Items.RemoveAt(0)
        End If
        frmImportLog.lstLog.Items.Add(e.Message)
        frmImportLog.lstLog.SelectedIndex = frmImportLog.lstLog.Items.Count - 1
        ' Flushing after every line keeps the file current if the import stops partway.
        swLog.WriteLine(e.Message)
        swLog.Flush()
        ' DoEvents lets the log form repaint while the import runs on the UI thread.
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub IH_RecordImporting(ByVal sender As Object, ByVal e As ImportHelper.RecordImportingEventArgs)
        ' The record number must lie within the bar's Minimum to Maximum range, or setting Value
        ' throws.
        frmImportLog.ProgressBar.Value = CInt(e.RecordNumber)
    End Sub

    Private Sub IH_RecordImported(ByVal sender As Object, ByVal e As ImportHelper.RecordImportedEventArgs)
        frmImportLog.lblNewRecords.Text = ""

        ' Result codes 0 to 3 each raise one counter. Any other code changes no counter, but the
        ' label is still rebuilt.
        Select Case CInt(e.Results)
            Case 0
                NewRecords += 1
            Case 1
                UpdatedRecords += 1
            Case 2
                NoFieldChanges += 1
            Case 3
                NoMainEntityFound += 1
        End Select

        ' Only nonzero counters appear. For example, New 3, Updated 0 and No Field Changed 2 give
        ' " | New: 3   | No Field Changed: 2  ".
        If NewRecords > 0 Then frmImportLog.lblNewRecords.Text &= " | New: " & NewRecords & "  "
        If UpdatedRecords > 0 Then frmImportLog.lblNewRecords.Text &= " | Updated: " & UpdatedRecords & "  "
        If NoFieldChanges > 0 Then frmImportLog.lblNewRecords.Text &= " | No Field Changed: " & NoFieldChanges & "  "
        If NoMainEntityFound > 0 Then frmImportLog.lblNewRecords.Text &= " | No Main Entity Found: " & NoMainEntityFound
    End Sub

End Class
