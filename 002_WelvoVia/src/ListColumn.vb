''' <summary>
''' Describes one list column: its field, width, sort indicator and a summary type name. The
''' two-argument constructor sets the sort indicator to 0. SummaryType stays "None" unless the
''' string overload supplies one.
''' </summary>
Public Class ListColumn

    Public Field As IField
    Public Width As Integer
    Public SortIndicator As Integer
    Public SummaryType As String = "None"

    Public Sub New(ByVal Field As IField, ByVal Width As Integer)
        Me.New(Field, Width, 0)
    End Sub

    Public Sub New(ByVal Field As IField, ByVal Width As Integer, ByVal SortIndicator As Integer)
        Me.Field = Field
        Me.Width = Width
        Me.SortIndicator = SortIndicator
    End Sub

    Public Sub New(ByVal Field As IField, ByVal Width As Integer, ByVal SummaryType As String)
        Me.Field = Field
        Me.Width = Width
        Me.SummaryType = SummaryType
    End Sub

End Class
