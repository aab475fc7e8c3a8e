''' <summary>
''' The Entity Manager's panel of the custom tables: add a table or change its options, define its
''' fields and its relationships. A change asks the manager to rebuild its tree.
''' </summary>
Public Class Tables

    Public Sub New(ByVal MetadataManager As MetaDataManager)
        MyBase.New(MetadataManager)
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' When set, ListTables shows only this table; Nothing shows them all.
    ''' </summary>
    Public Property CustomTable As CustomTable

    Private Sub Tables_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ListTables()
    End Sub

    Private Sub ListTables()
        lstTables.DisplayMember = "DisplayName"
        lstTables.Items.Clear()
        For Each t As CustomTable In MetadataManager.CTM.CustomTables
            ' Is compares by reference, so CustomTable must be the same object that
            ' MetadataManager.CTM.CustomTables returns, or the list stays empty.
            If CustomTable Is Nothing OrElse t Is CustomTable Then lstTables.Items.Add(t)
        Next
    End Sub

    ''' <summary>
    ''' Nothing when no row is selected. Every item is a CustomTable, so the cast holds.
    ''' </summary>
    Private ReadOnly Property SelectedTable As CustomTable
        Get
            Return CType(lstTables.SelectedItem, CustomTable)
        End Get
    End Property

    ''' <summary>
    ''' ListTables rebuilds the list, so after any change the selection is lost and the user picks
    ''' again.
    ''' </summary>
    Private Sub TablesChanged()
        ListTables()
        onActionOccured(Me, New BaseEntityManagerPanel.ActionOccuredEventArgs(BaseEntityManagerPanel.ActionOccuredEventArgs.Actions.RefreshEntities, New String() {}))
    End Sub

    Private Sub lnkAddTable_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkAddTable.LinkClicked
        Dim frm As New TableWizard(MetadataManager)
        ' Only OK counts as a change; a cancelled wizard leaves the list and the manager's tree
        ' alone.
        If frm.ShowDialog(Me) = DialogResult.OK Then TablesChanged()
    End Sub

    Private Sub lnkEditTable_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkEditTable.LinkClicked
        If SelectedTable Is Nothing Then Return
        Dim frm As New TableWizard(MetadataManager)
        frm.CustomTable = SelectedTable
        ' No refresh follows here, whatever the dialog returns.
        frm.ShowDialog(Me)
    End Sub

    Private Sub lnkDefineFields_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkDefineFields.LinkClicked
        Dim frm As New DefineFields(MetadataManager)
        ' With no selection the dialog opens without a table. The refresh below runs whatever the
        ' dialog returns.
        If SelectedTable IsNot Nothing Then frm.CustomTable = SelectedTable
        frm.ShowDialog(Me)
        TablesChanged()
    End Sub

    Private Sub lnkDefineRelationships_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkDefineRelationships.LinkClicked
        ' Relationships need a table; the dialog gets the table's Name, not the object.
        If SelectedTable Is Nothing Then Return
        Dim frm As New DefineRelationships(MetadataManager)
        frm.SetTable(SelectedTable.Name)
        frm.ShowDialog(Me)
    End Sub
End Class
