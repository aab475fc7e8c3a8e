''' <summary>
''' Declares a class with only an empty Events region.
''' </summary>
Public Class KPIControl

#Region "Events"

#End Region

End Class
