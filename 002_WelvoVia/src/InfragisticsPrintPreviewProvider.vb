''' <summary>
''' Shows the dashboard's print items in a Windows Forms print preview: it builds the report through
''' InfragisticsPrintManager, applies the landscape option to the document's default settings, shows
''' the dialog, and raises OnComplete once the dialog closes.
''' </summary>
Public Class InfragisticsPrintPreviewProvider
	Inherits PrintProvider

	Public Sub New(ByVal DashboardGrid As DashboardGrid)
		MyBase.New(DashboardGrid)
	End Sub

	Protected Overrides Function BeginPrint() As Boolean
		If PrintItems.Count > 0 Then
			Dim PrintManager As New InfragisticsPrintManager()
			PrintManager.GenerateReport(CurrentPrintList, Me.PrintOptions)

			Dim dlg As New System.Windows.Forms.PrintPreviewDialog
			PrintManager.PrintDocument.DefaultPageSettings.Landscape = Me.PrintOptions.IsLandscape
			dlg.Document = PrintManager.PrintDocument
			dlg.ShowDialog()
			dlg.Dispose()

			OnComplete(Me, New System.EventArgs())
		End If

	End Function
End Class
