' Shows the custom tables held by the metadata manager in a grid, so their tab and menu visibility
' flags can be switched in bulk and their screens opened for design. Double-clicks on cells and
' column headers change the table objects directly and then rebind the grid. Closing the form by
' any route saves the metadata, so the OK path notifies listeners first and the save runs when
' Close raises the Closed event.
#Region " Imports "

Imports System.Data.Linq.Mapping
Imports Act.Shared
Imports Act.Shared.Windows.Forms
Imports WelvoVia.Designer.Business
Imports WelvoVia.Designer.Layout

Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports System.ComponentModel
#End Region
Public Class QuickView

#Region " Constructor "

    ''' <summary>
    ''' The Load handler reads the manager, so it must be stored before the form is shown.
    ''' </summary>
    Public Sub New(ByVal MetadataManager As MetaDataManager)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        _MetadataManager = MetadataManager

    End Sub

#End Region

#Region " Properties "

    Private _MetadataManager As MetaDataManager
    Private ReadOnly Property MetadataManager() As MetaDataManager
        Get
            Return _MetadataManager
        End Get
    End Property


#End Region

#Region " Class Methods "

    Private Sub CustomTableQuickView_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Only OK is offered, because every change is applied to the table objects at once and
        ' there is nothing to cancel.
        Me.ShowCancelButton = False
        grdData.DataSource = MetadataManager.CTM.CustomTables
    End Sub
    Private Sub CustomTableQuickView_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ' Runs on every close, including the one started by OK, so edits are written even when the
        ' form is closed another way.
        MetadataManager.Save(Globals.MetadataFile, "AutoSave-QuickView")
    End Sub
    Protected Overrides Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        MyBase.btnOK_Click(sender, e)
        Globals.OnEntityManagerClosed(Me, New EventArgs)
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub


    Private Sub grdData_DoubleClickCell(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.DoubleClickCellEventArgs) Handles grdData.DoubleClickCell

        ' A double-click on column 1 flips ShowContactTab and copies the new value to the other
        ' four flags listed. For example, if ShowContactTab is True, all five become False.
        If e.Cell.Column.Index = 1 AndAlso TypeOf e.Cell.Row.ListObject Is CustomTable Then
            Dim value As Boolean = False
            Dim ct As CustomTable = CType(e.Cell.Row.ListObject, CustomTable)
            value = Not ct.ShowContactTab
            ct.ShowContactTab = value
            ct.ShowCompanyTab = value
            ct.ShowGroupTab = value
            ct.ShowInLookupMenu = value
            ct.ShowListView = value
            grdData.DataBind()
        End If
        ' Rows in the Screens band open their screen's form in design mode, owned by this dialog
        ' and shown without blocking it.
        If e.Cell.Band.Header.Caption = "Screens" Then
            Dim currScreen As Layout.Screen = CType(e.Cell.Row.ListObject, Layout.Screen)
            If Not currScreen Is Nothing Then
                Dim frm As SubEntityForm = currScreen.EntityForm
                frm.DesignMode = True
                frm.ShowDesignerButton = False
                frm.Show(Me)
            End If
        End If
    End Sub
    Private Sub grdData_DoubleClickHeader(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.DoubleClickHeaderEventArgs) Handles grdData.DoubleClickHeader
        ' The Count check guards the index 0 read below, which gives the value for every table.
        If Not e.Header.Column Is Nothing AndAlso MetadataManager.CTM.CustomTables.Count > 0 Then
            Dim fieldName As String = e.Header.Column.PropertyDescriptor.DisplayName

            ' Each branch negates the first table's flag and applies it to all tables. For
            ' example, if table 0 has ShowListView True and table 1 has False, both end False.
            If fieldName = "ShowContactTab" Then
                Dim value As Boolean = Not MetadataManager.CTM.CustomTables(0).ShowContactTab
                For Each ct As CustomTable In MetadataManager.CTM.CustomTables
                    ct.ShowContactTab = value
                Next
            ElseIf fieldName = "ShowCompanyTab" Then
                Dim value As Boolean = Not MetadataManager.CTM.CustomTables(0).ShowCompanyTab
                For Each ct As CustomTable In MetadataManager.CTM.CustomTables
                    ct.ShowCompanyTab = value
                Next
            ElseIf fieldName = "ShowGroupTab" Then
                Dim value As Boolean = Not MetadataManager.CTM.CustomTables(0).ShowGroupTab
                For Each ct As CustomTable In MetadataManager.CTM.CustomTables
                    ct.ShowGroupTab = value
                Next
            ElseIf fieldName = "ShowOpportunityTab" Then
                Dim value As Boolean = Not MetadataManager.CTM.CustomTables(0).ShowOpportunityTab
                For Each ct As CustomTable In MetadataManager.CTM.CustomTables
                    ct.ShowOpportunityTab = value
                Next
            ElseIf fieldName = "ShowListView" Then
                Dim value As Boolean = Not MetadataManager.CTM.CustomTables(0).ShowListView
                For Each ct As CustomTable In MetadataManager.CTM.CustomTables
                    ct.ShowListView = value
                Next
            ElseIf fieldName = "ShowInLookupMenu" Then
                Dim value As Boolean = Not MetadataManager.CTM.CustomTables(0).ShowInLookupMenu
                For Each ct As CustomTable In MetadataManager.CTM.CustomTables
                    ct.ShowInLookupMenu = value
                Next
            End If
            ' Rebinding makes the grid show the values changed directly on the objects.
            grdData.DataBind()
        End If

    End Sub

    Private Sub grdData_SelectionDrag(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles grdData.SelectionDrag
        ' The selected rows collection itself is the drag payload, offered only as a copy.
        grdData.DoDragDrop(grdData.Selected.Rows, DragDropEffects.Copy)
    End Sub

#End Region

End Class
