Imports System.Xml.Serialization
Public Class QueryTable
    ''' <summary>
    ''' The public fields are skipped by XML serialization, so only the TableAlias and Table
    ''' properties are written.
    ''' </summary>
    <XmlIgnore()> _
    Public _Table As Table
    <XmlIgnore()> _
    Public _TableAlias As String
    Public Property TableAlias() As String
        Get
            ' An empty or Nothing alias falls back to the table's DisplayName, and then to an
            ' empty string when no table is set.
            If Not String.IsNullOrEmpty(_TableAlias) Then Return _TableAlias
            If Not Me.Table Is Nothing Then Return Me.Table.DisplayName
            Return ""
        End Get
        Set(ByVal value As String)
            _TableAlias = value
        End Set
    End Property

    Public Property Table() As Table
        Get
            Return _Table
        End Get
        Set(ByVal value As Table)
            _Table = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return Me.TableAlias
    End Function

End Class
