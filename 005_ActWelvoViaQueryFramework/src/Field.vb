Imports System.Xml.Serialization

''' <summary>
''' A column of an ACT! reporting view, as ACT_COLUMNS describes it.
''' </summary>
Public Class Field
    Private _Table As Table

    ''' <summary>
    ''' XmlSerializer needs this parameterless constructor; it leaves Table Nothing.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(ByVal Table As Table)
        _Table = Table
    End Sub

    ''' <summary>
    ''' XmlIgnore keeps the owning table out of the XML, so after reading it back Table must be set
    ''' again.
    ''' </summary>
    <XmlIgnore()> _
    Public Property Table() As Table
        Get
            Return _Table
        End Get
        Set(ByVal value As Table)
            _Table = value
        End Set
    End Property

    Public Property DisplayName As String
    Public Property ActDataType As String
    Public Property PhysicalDataType As String
    Public Property FunctionColumn As String
    Public Property PhysicalColumn As String
    Public Property ViewName As String

    ''' <summary>
    ''' Lists and combo boxes show a Field by its DisplayName.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.DisplayName
    End Function
End Class
