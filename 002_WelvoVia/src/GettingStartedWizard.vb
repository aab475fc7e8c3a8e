''' <summary>
''' Shown the first time the dashboard opens inside ACT!: how to build a dashboard, and whether to
''' show this again (the dashboard's ShowGettingStartedWizard preference).
''' </summary>
Public Class GettingStartedWizard

    Private ReadOnly Dashboard As Dashboard

    Public Sub New(ByVal Dashboard As Dashboard)
        InitializeComponent()
        Me.Dashboard = Dashboard
        chkShowAgain.Checked = Dashboard.ShowGettingStartedWizard
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dashboard.ShowGettingStartedWizard = chkShowAgain.Checked
        Dashboard.SaveGlobalSettings()
    End Sub

End Class
