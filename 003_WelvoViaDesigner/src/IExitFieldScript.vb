''' <summary>
''' Contract for a script started through one Run call with exit-field arguments.
''' </summary>
Public Interface IExitFieldScript
    Sub Run(ByVal e As ExitFieldScriptRunEventArgs)
End Interface
