Imports System
Imports ACT.UI
Public Class ScriptRunEventArgs : Inherits EventArgs

    Public Args() As Object

    ''' <summary>
    ''' The array is held by reference, so the caller and the script see each other's changes to its
    ''' items.
    ''' </summary>
    Public Sub New(ByVal Args() As Object)
        Me.Args = Args
    End Sub
End Class

''' <summary>
''' Run expects Args in this order: the sub-control, the ACT control, then its DBFieldDescriptor.
''' </summary>
Public Class ExitFieldScriptRunEventArgs : Inherits EventArgs

    Public Args() As Object

    Public Sub New(ByVal Args() As Object)
        Me.Args = Args
    End Sub
End Class
