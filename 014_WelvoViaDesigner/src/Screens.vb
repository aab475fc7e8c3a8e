''' <summary>The Entity Manager's panel of the screens of the custom tables, opened to design them.</summary>
Public Class Screens
    ''' <summary>
    ''' Runs parallel to lstScreens.Items: ListScreens clears and fills both together, so entry i of
    ''' the list box is the screen at Listed(i). lnkDefineScreens relies on this to turn
    ''' SelectedIndex into a screen.
    ''' </summary>
    Private ReadOnly Listed As New List(Of Layout.Screen)

    Public Sub New(ByVal MetadataManager As MetaDataManager)
        MyBase.New(MetadataManager)
        InitializeComponent()
    End Sub

    Public Property CustomTable As CustomTable

    Private Sub Screens_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ListScreens()
    End Sub

    Private Sub ListScreens()
        lstScreens.Items.Clear()
        Listed.Clear()
        For Each t As CustomTable In MetadataManager.CTM.CustomTables
            ' A table with no screens is skipped. When the panel's CustomTable is set, only that
            ' same object is listed, compared by reference; when it is Nothing, every table is
            ' listed.
            If t.Screens Is Nothing OrElse (CustomTable IsNot Nothing AndAlso t IsNot CustomTable) Then Continue For
            For Each s As Layout.Screen In t.Screens
                lstScreens.Items.Add(t.DisplayName & ": " & s.Name)
                Listed.Add(s)
            Next
        Next
    End Sub

    Private Sub lnkDefineScreens_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkDefineScreens.LinkClicked
        Dim frm As New DefineScreens(MetadataManager)
        If lstScreens.SelectedIndex >= 0 Then
            ' The selected screen's table wins over the panel's CustomTable. If neither is set,
            ' SetTable is not called and the dialog opens without a table.
            frm.SetTable(Listed(lstScreens.SelectedIndex).TableName)
        ElseIf CustomTable IsNot Nothing Then
            frm.SetTable(CustomTable.Name)
        End If
        frm.ShowDialog(Me)
        ' Relists after the dialog closes, whatever it returns, so added or removed screens show.
        ' This also clears the selection.
        ListScreens()
    End Sub
End Class
