''' <summary>
''' The start of a plug-in: PluginController creates it and keeps the plug-in's components only
''' when Init returns True.
''' </summary>
Public Interface IPluginDriver
    Function Init() As Boolean
End Interface
