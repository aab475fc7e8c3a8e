''' <summary>Tells the user that the feature asked for is not part of the edition activated.</summary>
Public Class TaldaTroLiteFeatureNotAvailable
End Class
