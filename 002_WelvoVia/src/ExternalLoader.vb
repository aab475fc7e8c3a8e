''' <summary>
''' This class passes externally supplied load arguments on to the application.
''' </summary>
''' <remarks></remarks>
Public Class ExternalLoader


    ''' <summary>
    ''' The whole argument table is handed to Globals.Init unchanged.
    ''' </summary>
    Public Sub OnLoad(ByVal args As Hashtable)

        Globals.Init(args)
    End Sub


End Class
