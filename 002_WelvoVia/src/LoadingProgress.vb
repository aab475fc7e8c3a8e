''' <summary>
''' Shown while a slow step (loading a panel's settings, deleting records) runs.
''' </summary>
Public Class LoadingProgress

End Class
