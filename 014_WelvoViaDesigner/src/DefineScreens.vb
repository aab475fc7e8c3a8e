''' <summary>The screens of a custom table, to choose one to design.</summary>
Public Class DefineScreens
    Private ReadOnly MetadataManager As MetaDataManager

    Public Sub New(ByVal MetadataManager As MetaDataManager)
        InitializeComponent()
        Me.MetadataManager = MetadataManager
        For Each t As CustomTable In MetadataManager.CTM.CustomTables
            cboTable.Items.Add(t.Name)
        Next
    End Sub

    ''' <summary>Shows the screens of the table with this name.</summary>
    Public Sub SetTable(ByVal Name As String)
        cboTable.SelectedItem = Name
    End Sub

    Private Sub cboTable_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTable.SelectedIndexChanged
        lstScreens.Items.Clear()
        Dim t As CustomTable = MetadataManager.CTM.CustomTable(CStr(cboTable.SelectedItem))
        If t IsNot Nothing AndAlso t.Screens IsNot Nothing Then
            For Each s As Layout.Screen In t.Screens
                lstScreens.Items.Add(s.Name)
            Next
        End If
    End Sub
End Class
