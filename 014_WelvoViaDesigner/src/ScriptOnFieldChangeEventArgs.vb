''' <summary>
''' Carries a changed Field or a Relationship. Whichever one the constructor isn't given becomes a
''' newly created object, never Nothing.
''' </summary>
Public Class ScriptOnFieldChangeEventArgs : Inherits EventArgs

    Public Field As Field
    Public Relationship As Relationship

    Public Sub New(ByVal Field As Field)
        Me.Field = Field
        Me.Relationship = New Relationship(True)
    End Sub
    Public Sub New(ByVal Relationship As Relationship)
        Me.Relationship = Relationship
        Me.Field = New Field
    End Sub

End Class
