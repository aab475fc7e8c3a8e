' Stand-in for Infragistics.Win.UltraWinProgressBar.UltraProgressBar: a WinForms progress bar.
Namespace Infragistics.Win.UltraWinProgressBar

    Public Class UltraProgressBar
        Inherits ProgressBar
    End Class

End Namespace
