Public Class NameDescriptionPair

    Public Name As String
    Public Description As String

End Class

''' <summary>
''' Class used to create panels at runtime.
''' </summary>
''' <remarks>
''' The panel factory class contains shared methods used to create panels
''' at runtime.  
''' </remarks>
Public Class PanelFactory
    ''' <summary>
    ''' Creates a new panel instance.  The type passed into the function is the data
    ''' type associated with the particular panel instance.
    ''' </summary>
    ''' <param name="Type">Data Type for the panel.</param>
    ''' <returns>New Panel Instance.</returns>
    Public Overloads Shared Function CreateNewPanel(ByVal Type As System.Type) As BasePanel
        Return CreateNewPanel(Type, "")
    End Function
    ''' <summary>
    ''' Creates a new panel instance of the given type.  If the type is missing or
    ''' cannot be created, a blank panel is returned instead.
    ''' </summary>
    ''' <param name="Type">Type - The type of panel to be created</param>
    ''' <param name="ID">ID - the existing ID of the panel from the definition file.</param>
    ''' <returns>BasePanel - This creates a new instance of an object deriving
    ''' from BasePanel</returns>
    Public Overloads Shared Function CreateNewPanel(ByVal Type As System.Type, ByVal ID As String) As BasePanel
        Dim retForm As BasePanel
        If Not Type Is Nothing Then
            Try
                ' The type needs a public parameterless constructor and must derive from
                ' BasePanel; otherwise the call or the cast throws and the blank panel is used.
                retForm = CType(Activator.CreateInstance(Type), BasePanel)
            Catch ex As Exception
                ' Logged before the message box, so the error is recorded while the modal box
                ' waits for the user.
                Logging.WriteToLog("Error: PanelFactory" + Chr(13) + Chr(10) + ex.ToString(), Logging.DiagnosticLevel.ErrorLog)
                MsgBox("There was an error loading the panel.  Because of this error, a blank panel will be loaded.  The error details are: " + ex.ToString())
                retForm = New BlankPanel
            End Try
        Else
            ' A missing type gives a blank panel with no log entry and no message.
            retForm = New BlankPanel
        End If
        Return retForm
    End Function

End Class
