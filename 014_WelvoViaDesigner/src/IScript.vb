''' <summary>
''' Declares load, before-close and field-change callbacks, each with its own event-args type.
''' </summary>
Public Interface IScript

    Sub OnLoad(ByVal e As ScriptOnLoadEventArgs)

    Sub OnBeforeClose(ByVal e As ScriptOnBeforeCloseEventArgs)

    Sub OnFieldChange(ByVal e As ScriptOnFieldChangeEventArgs)

End Interface
