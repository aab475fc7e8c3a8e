' Declares a protected toolbar print button for the CSEDataGrid user control, with Option Strict
' Off allowing late-bound calls in this part.
Option Strict Off
Imports Infragistics
Imports Infragistics.Win.UltraWinGrid
Imports Act.Shared
Imports System.ComponentModel
Imports [Shared] = Act.Shared
Imports Microsoft.Office.Interop.Word
Imports Microsoft.Office.Interop
Imports Infragistics.Excel
Imports System.IO.IsolatedStorage
Imports System.Deployment.Application

Partial Public Class CSEDataGrid
    Inherits System.Windows.Forms.UserControl


#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to this button's events, and Protected also makes it
    ''' reachable from subclasses.
    ''' </summary>
    Protected WithEvents btnPrint As System.Windows.Forms.ToolStripButton

#End Region

End Class
