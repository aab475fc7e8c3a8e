''' <summary>Adds a field of the table to a screen being designed.</summary>
Public Class AddFieldToScreenDialog
    Private ReadOnly CustomTable As CustomTable
    Private ReadOnly Screen As Layout.Screen
    Private ReadOnly Form As SubEntityForm

    Public Sub New(ByVal CustomTable As CustomTable, ByVal Screen As Layout.Screen, ByVal Form As SubEntityForm)
        InitializeComponent()
        Me.CustomTable = CustomTable
        Me.Screen = Screen
        Me.Form = Form
    End Sub
End Class
