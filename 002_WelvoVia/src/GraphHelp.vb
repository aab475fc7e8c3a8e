''' <summary>
''' Explains the graph settings (Help button of the graph properties).
''' </summary>
Public Class GraphHelp

End Class
