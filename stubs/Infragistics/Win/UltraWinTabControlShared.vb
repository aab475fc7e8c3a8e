' Stand-in for the tab control's shared page (Infragistics UltraWinTabControl): controls placed on
' it show on every tab.
Namespace Infragistics.Win.UltraWinTabControl

    Public Class UltraTabSharedControlsPage
        Inherits Panel
    End Class

    Partial Public Class UltraTabControl
        Public Property SharedControlsPage As UltraTabSharedControlsPage
    End Class

End Namespace
