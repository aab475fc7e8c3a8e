''' <summary>
''' Basically just provides methods/properties to substitute for IField
''' </summary>
''' <remarks></remarks>
Public Class Field
    Inherits System.ComponentModel.PropertyDescriptor

    ''' <summary>
    ''' The wrapped field, to which every metadata and value request below is forwarded.
    ''' </summary>
    Private _MyField As IField
    Public Sub New(ByVal IField As IField, ByVal name As String, ByVal attributes As Attribute())
        ' The descriptor's name is taken from the field itself, so a Nothing field makes this line
        ' throw.
        MyBase.New(IField.Name, attributes)
        Me._MyField = IField
    End Sub
    Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
        Return False
    End Function

    Public Overrides ReadOnly Property DisplayName() As String
        Get
            Return Me._MyField.DisplayName
        End Get
    End Property

    Public Overrides ReadOnly Property ComponentType() As System.Type
        Get
            Return GetType(String)
        End Get
    End Property

	''' <summary>
	''' Passing the component to MyField calls the field's default indexed property, so the field
	''' itself pulls the value out of the row object.
	''' </summary>
	Public Overrides Function GetValue(ByVal component As Object) As Object
		Return Me.MyField(component)
	End Function

	''' <summary>
	''' Together with CanResetValue returning False and the empty SetValue and ResetValue, this
	''' makes bound views treat the column as display-only.
	''' </summary>
	Public Overrides ReadOnly Property IsReadOnly() As Boolean
		Get
			Return True
		End Get
	End Property

	Public Overrides ReadOnly Property PropertyType() As System.Type
		Get
			Return Me.MyField.PropertyType
		End Get
	End Property

	Public Overrides Sub ResetValue(ByVal component As Object)

	End Sub

	Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

	End Sub

	''' <summary>
	''' With no Return, Visual Basic returns the default False.
	''' </summary>
	Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean

	End Function

    Public ReadOnly Property MyField() As IField
        Get
            Return Me._MyField
        End Get
    End Property

    Public ReadOnly Property DataType() As WelvoVia.IField.DataTypes
        Get
            Return MyField.DataType
        End Get
    End Property

    ''' <summary>
    ''' Without a wrapped field, precision falls back to 10 on the left and 8 on the right.
    ''' </summary>
    Public Overridable ReadOnly Property PrecisionLeft() As Integer
        Get
            If Not MyField Is Nothing Then
                Return MyField.PrecisionLeft
            Else
                Return 10
            End If
        End Get
    End Property

    Public Overridable ReadOnly Property PrecisionRight() As Integer
        Get
            If Not MyField Is Nothing Then
                Return MyField.PrecisionRight
            Else
                Return 8
            End If
        End Get
    End Property
End Class
