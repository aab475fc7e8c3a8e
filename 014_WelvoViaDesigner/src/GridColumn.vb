Imports Act.Framework
Imports Act.Framework.Database

Public Class GridColumn

#Region "Sort Enumeration"
    Public Enum SortIndicator
        None
        Ascending
        Descending
        ''' <summary>
        ''' Separate from None: sorting is switched off, not just unset.
        ''' </summary>
        Disabled
    End Enum
#End Region

#Region "Instance Variables"
    Dim _Field As Field
    Dim _Width As Integer
    Dim _SortType As SortIndicator
    Dim _SummaryType As String
#End Region

#Region "Constructors"
    Public Sub New(ByVal Field As Field)
        ' Defaults: width 120, unsorted, and SummaryType "-1" (the integer is converted to a
        ' string).
        Me.New(Field, Constants.DEFAULTCOLUMNWIDTH, SortIndicator.None, -1)
    End Sub

    ''' <summary>
    ''' Stores every argument as given with no checks, so Field may be Nothing and Width may be zero
    ''' or negative; the other members cope with a missing field only in DisplayName.
    ''' </summary>
    Public Sub New(ByVal Field As Field, ByVal Width As Integer, ByVal SortType As SortIndicator, ByVal SummaryType As String)
        _Field = Field
        _Width = Width
        _SortType = SortType
        _SummaryType = SummaryType
    End Sub
#End Region

    Public ReadOnly Property DisplayName() As String
        Get
            If Field IsNot Nothing Then
                ' The Nothing check keeps a field-less column from throwing when its header name
                ' is read.
                Return Field.DisplayName

            End If
            ' A column with no field shows an empty header name.
            Return ""
        End Get
    End Property

    Public ReadOnly Property Field() As Field
        Get
            ' There is no setter, so a column's field is fixed once it is constructed.
            Return _Field
        End Get
    End Property

    Public Property Width() As Integer
        Get
            Return _Width
        End Get
        Set(ByVal value As Integer)
            ' Any integer is accepted; no minimum width is enforced here.
            _Width = value
        End Set
    End Property

    Public Property SortType() As SortIndicator
        Get
            Return _SortType
        End Get
        Set(ByVal value As SortIndicator)
            ' Disabled and None are both just stored values; nothing in this class treats them
            ' differently.
            _SortType = value
        End Set
    End Property

    Public Property SummaryType() As String
        Get
            Return _SummaryType
        End Get
        Set(ByVal value As String)
            ' Any string is kept as is, including Nothing, since no values are checked here.
            _SummaryType = value
        End Set
    End Property

End Class
