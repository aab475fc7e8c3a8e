''' <summary>
''' Contract for scripts with load, field-change and before-close handlers, each taking its own
''' arguments.
''' </summary>
Public Interface IScript
    Sub OnBeforeClose(ByVal e As ScriptOnBeforeCloseEventArgs)
    Sub OnFieldChange(ByVal e As ScriptOnFieldChangeEventArgs)
    Sub OnLoad(ByVal e As ScriptOnLoadEventArgs)
End Interface
