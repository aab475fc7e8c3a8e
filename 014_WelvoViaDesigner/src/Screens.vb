''' <summary>The Entity Manager's panel of the screens of the custom tables.</summary>
Public Class Screens

    Public Sub New(ByVal MetadataManager As MetaDataManager)
        MyBase.New(MetadataManager)
        InitializeComponent()
    End Sub

    Public Property CustomTable As CustomTable

    Private Sub Screens_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lstScreens.Items.Clear()
        For Each t As CustomTable In MetadataManager.CTM.CustomTables
            If t.Screens Is Nothing OrElse (CustomTable IsNot Nothing AndAlso t IsNot CustomTable) Then Continue For
            For Each s As Layout.Screen In t.Screens
                lstScreens.Items.Add(t.DisplayName & ": " & s.Name)
            Next
        Next
    End Sub
End Class
