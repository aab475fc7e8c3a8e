''' <summary>
''' Declares a single method "Run", this method is intended to be executed when a user tries to exit a field.
''' If validation fails in this method, the user should not be able to leave the field.
''' </summary>
Public Interface IExitFieldScript

    ''' <summary>
    ''' This method is intended to be executed when a user tries to exit a field.
    ''' If validation fails in this method, the user should not be able to leave the field.
    ''' </summary>
    ''' <param name="e">Contains a handle to the field.</param>
    Sub Run(ByVal e As ExitFieldScriptRunEventArgs)

End Interface
