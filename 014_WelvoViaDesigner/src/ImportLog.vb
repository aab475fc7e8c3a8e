''' <summary>
''' Declares a public class with no members, so its instances hold no state and offer only inherited
''' Object behavior.
''' </summary>
Public Class ImportLog

End Class
