''' <summary>
''' Carries a close reason and a Cancel flag. The constructor copies Cancel, so later changes show
''' only in this field.
''' </summary>
Public Class ScriptOnBeforeCloseEventArgs : Inherits EventArgs

    Public Cancel As Boolean
    Public _CloseReason As String
   
    Public Sub New(ByVal CloseReason As String, ByRef Cancel As Boolean)
        Me.Cancel = Cancel
        _CloseReason = CloseReason
    End Sub

    Public ReadOnly Property CloseReason() As String
        Get
            Return _CloseReason
        End Get
    End Property
   
End Class
