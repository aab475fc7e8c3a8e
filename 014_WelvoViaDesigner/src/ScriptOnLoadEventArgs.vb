''' <summary>
''' Carries no data; it gives script OnLoad handlers their own argument type.
''' </summary>
Public Class ScriptOnLoadEventArgs : Inherits EventArgs

End Class
