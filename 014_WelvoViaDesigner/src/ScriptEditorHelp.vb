''' <summary>Help on writing scripts; Value is the text of the topic shown.</summary>
Public Class ScriptEditorHelp

    Public Property Value As String
        Get
            Return txtHelp.Text
        End Get
        Set(ByVal value As String)
            txtHelp.Text = value
        End Set
    End Property

End Class
