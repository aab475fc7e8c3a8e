''' <summary>The fields of a table, to drag onto a screen being designed.</summary>
Public Class FieldList
    Private ReadOnly CustomTable As CustomTable
    Private ReadOnly Screen As Layout.Screen

    Public Sub New(ByVal CustomTable As CustomTable, ByVal Screen As Layout.Screen)
        InitializeComponent()
        Me.CustomTable = CustomTable
        Me.Screen = Screen
    End Sub
End Class
