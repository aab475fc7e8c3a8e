''' <summary>
''' Prints the dashboard's items through the standard print dialog: it builds the Infragistics
''' report and, only if the user confirms, sets landscape from the options, prints, raises
''' OnComplete and returns True; cancelling, or having no items, returns False without raising
''' OnComplete.
''' </summary>
Public Class InfragisticsPrintProvider
	Inherits PrintProvider

	Public Sub New(ByVal DashboardGrid As DashboardGrid)
		MyBase.New(DashboardGrid)
	End Sub

	Protected Overrides Function BeginPrint() As Boolean
		If PrintItems.Count > 0 Then
			Dim PrintManager As New InfragisticsPrintManager()
			PrintManager.GenerateReport(CurrentPrintList, Me.PrintOptions)

			Dim dlg As New System.Windows.Forms.PrintDialog
			dlg.Document = PrintManager.PrintDocument
            If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
				PrintManager.PrintDocument.DefaultPageSettings.Landscape = Me.PrintOptions.IsLandscape
				PrintManager.PrintDocument.Print()
				dlg.Dispose()
            Else
                dlg.Dispose()
                Exit Function
            End If

            OnComplete(Me, New System.EventArgs())
            Return True
        End If

	End Function
End Class
