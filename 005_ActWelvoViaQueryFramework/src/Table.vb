Imports Act.Framework
Imports System.Xml.Serialization

Public Class Table
    Private _DisplayName As String
    Private _Description As String
    Private _ProviderViewName As String
    Private _PrimaryKey As String
    Private _Fields As List(Of Field)
    ''' <summary>
    ''' Starts as an empty list, but the setter accepts any list, including Nothing.
    ''' </summary>
    Private _Associations As New List(Of Association)

    Public Property DisplayName() As String
        Get
            Return _DisplayName
        End Get
        Set(ByVal value As String)
            _DisplayName = value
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

    Public Property ProviderViewName() As String
        Get
            Return _ProviderViewName
        End Get
        Set(ByVal value As String)
            _ProviderViewName = value
        End Set
    End Property

    Public Property PrimaryKey() As String
        Get
            Return _PrimaryKey
        End Get
        Set(ByVal value As String)
            _PrimaryKey = value
        End Set
    End Property

    ''' <summary>
    ''' Matches case-insensitively on either DisplayName or FunctionColumn and returns the first
    ''' hit. A field whose ActDataType is "KeyID" is returned only when its ViewName equals this
    ''' table's ProviderViewName, so key fields from other views are passed over. Returns Nothing
    ''' when no field qualifies.
    ''' </summary>
    Public Function GetField(ByVal DisplayName As String) As Field
        For Each f As Field In Me.Fields
            If f.DisplayName.ToUpper = DisplayName.ToUpper OrElse f.FunctionColumn.ToUpper = DisplayName.ToUpper Then
                If f.ActDataType <> "KeyID" OrElse f.ViewName.ToUpper = Me.ProviderViewName.ToUpper Then
                    Return f
                End If
            End If
        Next
        Return Nothing
    End Function

    <XmlIgnore()> _
    Public Property Associations() As List(Of Association)
        Get
            Return _Associations
        End Get
        Set(ByVal value As List(Of Association))
            _Associations = value
        End Set
    End Property

    ''' <summary>
    ''' Skipped by XML serialization and created on first read, so callers fill it in place and
    ''' never get Nothing.
    ''' </summary>
    <XmlIgnore()> _
    Public ReadOnly Property Fields() As List(Of Field)
        Get
            If _Fields Is Nothing Then
                _Fields = New List(Of Field)
            End If
            Return _Fields
        End Get
    End Property
End Class
