' Defines an Act field with no stored column whose value is computed on demand by a
' caller-supplied delegate. Value first resolves the sub-component of the passed object that
' belongs to this field's table through ACTComponentController.GetSubComponent. It then hands the
' field's Name and that sub-component to the delegate. Missing delegates, unresolved
' sub-components and delegate exceptions all produce an empty string, and exceptions are also
' logged.
Imports Act.Framework.Components
Imports System.CodeDom
Imports Act.Shared.Extensions

Public Class DynamicACTField
    Inherits ACTField
    Sub New(ByVal FieldDescriptor As Act.Framework.ComponentModel.DBFieldDescriptor, ByVal Table As Global.WelvoVia.ACTPanels.Globals.ComponentTypes, ByVal Name As String, ByVal DisplayName As String, ByVal ValueMethod As dValue)

        ' Defaults to a field that is neither date nor numeric, and Nothing gives DataType the
        ' enum's default value.
        Me.New(FieldDescriptor, Table, Name, DisplayName, ValueMethod, False, False, Nothing)
    End Sub
    Sub New(ByVal FieldDescriptor As Act.Framework.ComponentModel.DBFieldDescriptor, ByVal Table As Global.WelvoVia.ACTPanels.Globals.ComponentTypes, ByVal Name As String, ByVal DisplayName As String, ByVal ValueMethod As dValue, ByVal IsDate As Boolean, ByVal IsNumeric As Boolean, ByVal DataType As IField.DataTypes)
        ' Marks the base field as Dynamic and passes the table enum's member name as its final
        ' argument.
        MyBase.New(FieldDescriptor, Table, ACTField.Type.Dynamic, Table.ToString)
        _Name = Name
        _DisplayName = DisplayName
        _dValue = ValueMethod
        _IsDate = IsDate
        _IsNumeric = IsNumeric
        _DataType = DataType
    End Sub

    ''' <summary>
    ''' Receives the field's Name and the resolved sub-component, and returns the value to display.
    ''' </summary>
    Delegate Function dValue(ByVal Name As String, ByVal Obj As Object) As Object
    Private _dValue As dValue
    Private _DisplayName As String
    Private _Name As String
    Private _IsDate As Boolean
    Private _IsNumeric As Boolean
    Private _DataType As IField.DataTypes
    Public Overrides ReadOnly Property DisplayName() As String
        Get
            Return _DisplayName
        End Get
    End Property
    Public Overrides ReadOnly Property Name() As String
        Get
            Return _Name
        End Get
    End Property

    Public Overrides ReadOnly Property IsDate() As Boolean
        Get
            Return _IsDate
        End Get
    End Property

    Public Overrides ReadOnly Property IsNumeric() As Boolean
        Get
            Return _IsNumeric
        End Get
    End Property

    Public Overrides ReadOnly Property DataType() As IField.DataTypes
        Get
            Return _DataType
        End Get
    End Property

    Public Overrides ReadOnly Property Value(ByVal Obj As Object) As Object
        Get
            Try
                If Not _dValue Is Nothing Then
                    ' Narrows Obj to the component for this field's table, so the delegate never
                    ' sees the outer object.
                    Dim SubObj As Object = ACTComponentController.GetSubComponent(Me, Obj, _Table, Table, FieldDescriptor)

                    If Not SubObj Is Nothing Then
                        Return _dValue(Me.Name, SubObj)
                    End If

                End If
            Catch ex As Exception
                ' Exceptions are swallowed after logging, so a failing delegate shows as an empty
                ' value rather than breaking the caller.
                Logging.WriteToLog("There was an error in a delegate method with a virtual act field.  " & ex.ToString, Logging.DiagnosticLevel.Basic)
            End Try

            ' Reached on a missing delegate, an unresolved sub-component or a caught exception.
            Return ""
        End Get
    End Property
End Class
