Imports Act.Framework.Synchronization
Public Class PrideLorReferralPreferences
    Inherits BaseComponentProperties

#Region " Overrides "

    Private _PrideLorReferralInfo As PrideLorReferralInfo

#End Region

#Region " Windows Form Designer generated code "

    Public Sub New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

#End Region

    Private ReadOnly Property PrideLorReferralInfo() As PrideLorReferralInfo
        Get
            Return _PrideLorReferralInfo
        End Get
    End Property

    Public Overrides Sub SetComponent(ByVal Component As IDataComponent)
        ' Must be called before Load, which reads both dates from this object.
        _PrideLorReferralInfo = Component
    End Sub

    Private Sub ActivitiesGraphPreferences_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The saved text, so that a relative range such as "Last 30 Days" stays relative after OK.
        dfFrom.Text = Me.PrideLorReferralInfo.DateFrom(False)
        ' An empty saved date falls back to a relative range, and pressing OK then stores these
        ' defaults.
        If dfFrom.Text = "" Then dfFrom.Text = "Last 30 Days"
        dfTo.Text = Me.PrideLorReferralInfo.DateTo(False)
        If dfTo.Text = "" Then dfTo.Text = "Next 30 Days"

    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click

        PrideLorReferralInfo.DateFrom = dfFrom.Text
        PrideLorReferralInfo.DateTo = dfTo.Text

    End Sub

End Class
