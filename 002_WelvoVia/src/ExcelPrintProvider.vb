''' <summary>
''' Exports dashboard panels to an Excel workbook through the WelvoVia.Excel wrapper. BeginPrint,
''' reached through the PrintProvider base, starts the wrapper and sends the list inside each
''' UltraList or KPIControl panel of CurrentPrintList to ExportListViewToExcel. It then adds
''' per-panel and final totals as the settings call for. ShowTotalsAtBottom and Filename must be set
''' before printing, because they steer both the export calls and the save step. Excel is closed
''' only when a filename was given, and start-up and per-panel failures are logged rather than
''' thrown.
''' </summary>
Public Class ExcelPrintProvider
    Inherits PrintProvider
    Public Sub New(ByVal DashboardGrid As DashboardGrid)
        MyBase.New(DashboardGrid)
    End Sub
    ''' <summary>
    ''' When True, each panel is exported without its own totals, since the export receives Not
    ''' ShowTotalsAtBottom, and ShowAllPanelsTotals is called once after the loop instead.
    ''' </summary>
    Private _ShowTotalsAtBottom As Boolean
    Public Property ShowTotalsAtBottom() As Boolean
        Get
            Return _ShowTotalsAtBottom
        End Get
        Set(ByVal Value As Boolean)
            _ShowTotalsAtBottom = Value
        End Set
    End Property
    Private _Filename As String = ""
    Public Property Filename() As String
        Get
            Return _Filename
        End Get
        Set(ByVal Value As String)
            ' Any value containing ".xls" is cut at its last dot, so "C:\out\report.xlsx" is
            ' stored as "C:\out\report". A Nothing value throws here, because Contains is called
            ' on it.
            If Value.Contains(".xls") Then Value = Value.Substring(0, Value.LastIndexOf("."))
            _Filename = Value
        End Set
    End Property
    Protected Overrides Function BeginPrint() As Boolean
        ' An empty PrintItems list does nothing at all, and Excel is never started.
        If PrintItems.Count > 0 Then
            Dim ExcelReport As WelvoVia.Excel = Nothing
            Logging.WriteToLog("BeginPrint()", Logging.DiagnosticLevel.InfoLog)
            Try
                ExcelReport = New WelvoVia.Excel
            Catch ex As Exception
                Logging.WriteToLog("There was a problem starting Microsoft Excel.  " & ex.ToString, Logging.DiagnosticLevel.ErrorLog)
            End Try
            ' If the wrapper could not be created, the start-up error has already been logged and
            ' no panel is exported.
            If Not ExcelReport Is Nothing Then
                Try
                    For Each Panel In CurrentPrintList
                        ' Each panel has its own Try, so one failing export is logged and the
                        ' remaining panels still go out.
                        Try
                            ' Matches a display style that is the class itself or a direct
                            ' subclass only; a deeper subclass falls through every branch and is
                            ' skipped.
                            If Panel.DisplayStyle.GetType.BaseType Is GetType(ListControl) OrElse Panel.DisplayStyle.GetType Is GetType(ListControl) Then
                            ElseIf Panel.displaystyle.GetType.BaseType Is GetType(UltraList) OrElse Panel.DisplayStyle.GetType Is GetType(UltraList) Then
                                ExcelReport.ExportListViewToExcel(DirectCast(Panel.DisplayStyle, UltraList).List, Panel.Title, Not Me.ShowTotalsAtBottom, Filename = "")
                            ElseIf Panel.DisplayStyle.GetType.BaseType Is GetType(KPIControl) OrElse Panel.DisplayStyle.GetType Is GetType(KPIControl) Then
                                ExcelReport.ExportListViewToExcel(DirectCast(Panel.DisplayStyle, KPIControl).lstList, Panel.Title, Not Me.ShowTotalsAtBottom, Filename = "")
                            End If
                        Catch ex As Exception
                            Logging.WriteToLog(ex.ToString, Logging.DiagnosticLevel.ErrorLog)
                        End Try
                    Next
                    If ShowTotalsAtBottom Then
                        ExcelReport.ShowAllPanelsTotals()
                    End If
                    ' Final totals combine several panels, so a single-panel print skips them.
                    If CurrentPrintList.Count > 1 Then
                        ExcelReport.ShowFinalTotals()
                    End If
                    If Not Filename = "" Then
                        Logging.WriteToLog("Saving: " & Filename, Logging.DiagnosticLevel.InfoLog)
                        ExcelReport.Save(Filename)
                        ExcelReport.CloseExcel()
                    End If
                    ' On success the wrapper is released here and set to Nothing, which leaves the
                    ' Finally block with nothing to do. The forced collection then lets finalizers
                    ' of released objects run before the method returns.
                    ExcelReport.Dispose()
                    ExcelReport = Nothing
                    GC.Collect()
                    GC.WaitForPendingFinalizers()
                Catch ex As Exception
                    Logging.WriteToLog("There was an error printing to Excel.  " & ex.ToString, Logging.DiagnosticLevel.ErrorLog)
                Finally
                    ' A live wrapper is still held here only when an exception was thrown inside
                    ' the Try. In that case Excel is closed, when saving, and the wrapper is
                    ' disposed.
                    If Not ExcelReport Is Nothing Then
                        Try
                            If Not Filename = "" Then ExcelReport.CloseExcel()
                        Catch ex As Exception
                            Logging.WriteToLog(ex.ToString, Logging.DiagnosticLevel.ErrorLog)
                        End Try
                        ExcelReport.Dispose()
                        ExcelReport = Nothing
                    End If
                End Try
            End If

        End If
    End Function
End Class
