' Builds the dashboard's current print list into a report with InfragisticsPrintManager and writes
' it out as a PDF. When PDFFilename is empty, a save dialog asks for the path. The report is built
' before the path is known and can be opened with the shell afterwards. OnComplete is raised only
' when a file was written.
Option Strict On

Imports Infragistics.Win.UltraWinGrid.DocumentExport

Public Class InfragisticsPDFPrintProvider
    Inherits PrintProvider
    Public Sub New(ByVal DashboardGrid As DashboardGrid)
        MyBase.New(DashboardGrid)
    End Sub
    Private _PDFFilename As String
    Public Property PDFFilename() As String
        Get
            Return _PDFFilename
        End Get
        Set(ByVal Value As String)
            _PDFFilename = Value
        End Set
    End Property
    Private _OpenWhenDone As Boolean
    Public Property OpenWhenDone() As Boolean
        Get
            Return _OpenWhenDone
        End Get
        Set(ByVal Value As Boolean)
            _OpenWhenDone = Value
        End Set
    End Property
    Protected Overrides Function BeginPrint() As Boolean
        If PrintItems.Count > 0 Then
            Dim PrintManager As New InfragisticsPrintManager
            PrintManager.GenerateReport(CurrentPrintList, PrintOptions)
            ' A path picked in the dialog is stored in PDFFilename, so later prints from this
            ' instance reuse it without asking again.
            If PDFFilename = "" Then
                Dim d As New SaveFileDialog
                d.AddExtension = True
                d.DefaultExt = "pdf"
                d.Filter = "PDF|*.pdf"
                d.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
                Dim Result As DialogResult = d.ShowDialog
                If Result = DialogResult.OK Or Result = DialogResult.Yes Then
                    PDFFilename = d.FileName
                Else
                    ' Cancelling returns the default False and raises no OnComplete, although the
                    ' report has already been generated.
                    Exit Function
                End If
            End If
            PrintManager.GeneratePDF(PDFFilename)
            If OpenWhenDone Then
                Process.Start(PDFFilename)
            End If
            OnComplete(Me, New EventArgs)
            Return True

        End If
    End Function
End Class
