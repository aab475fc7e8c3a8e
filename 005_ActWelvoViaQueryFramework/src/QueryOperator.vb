Imports System.Xml.Serialization

Public Class QueryOperator
    Private _Name As String
    Private _Description As String
    Private _Syntax As String
    Private _ValidDataTypes As List(Of String)
    Private _TextConversion As String

    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return _Description
        End Get
        Set(ByVal value As String)
            _Description = value
        End Set
    End Property

    <XmlIgnore()> _
    Public Property Syntax() As String
        Get
            Return _Syntax
        End Get
        Set(ByVal value As String)
            _Syntax = value
        End Set
    End Property

    ''' <summary>
    ''' Excluded from XML serialization like Syntax, so it must be filled in code; it is created on
    ''' first read, so it is never Nothing and callers add to it directly.
    ''' </summary>
    <XmlIgnore()> _
    Public ReadOnly Property ValidDataTypes() As List(Of String)
        Get
            If _ValidDataTypes Is Nothing Then
                _ValidDataTypes = New List(Of String)
            End If
            Return _ValidDataTypes
        End Get
    End Property

    Public Property TextConversion() As String
        Get
            Return _TextConversion
        End Get
        Set(ByVal value As String)
            _TextConversion = value
        End Set
    End Property

    ''' <summary>
    ''' A "*" entry accepts every type. Otherwise the argument is upper-cased but entries are
    ''' compared as stored, so only upper-case entries can match: "TEXT" accepts "text", while
    ''' "Text" matches nothing.
    ''' </summary>
    Public Function IsValidDataType(ByVal DataType As String) As Boolean
        If Me.ValidDataTypes.Contains("*") Then Return True
        Return Me.ValidDataTypes.Contains(DataType.ToUpper)
    End Function

    ''' <summary>
    ''' Syntax is a composite format string: {0} gets the table and {1} the field, each wrapped in
    ''' double quotes, and {2} gets the value unchanged, so "{0}.{1} = {2}" with Contact, Name and
    ''' 'x' gives "Contact"."Name" = 'x'.
    ''' </summary>
    Default Public ReadOnly Property Clause(ByVal Table As String, ByVal Field As String, ByVal Val As String) As String
        Get
            Return String.Format(Me.Syntax, """" & Table & """", """" & Field & """", Val)
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return Me.Name
    End Function
End Class
