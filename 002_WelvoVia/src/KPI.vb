''' <summary>
''' A KPI pairs a display name, a column width, a currency flag and a KPIEventHandler delegate that
''' computes the indicator's values. All constructors chain into the four-argument one: omitting the
''' width gives 100, and omitting the currency flag gives False. Calling the handler means passing a
''' KPIEventHandlerEventArgs holding the KPI name, an ArrayList of objects and a grouping field. It
''' returns a KPIReturnSet wrapping a Dictionary of Double values keyed by string. After
''' construction only ColumnWidth can change.
''' </summary>
Public Class KPI

    Private _Name As String
    Private _ColumnWidth As Integer
    Private _handler As KPIEventHandler
    Private _IsCurrency As Boolean

    ''' <summary>
    ''' For example, New("Total", h) chains to New("Total", 100, False, h).
    ''' </summary>
    Public Sub New(ByVal Name As String, ByVal Handler As KPIEventHandler)
        Me.New(Name, 100, Handler)
    End Sub

    Public Sub New(ByVal Name As String, ByVal ColumnWidth As Integer, ByVal Handler As KPIEventHandler)
        Me.New(Name, ColumnWidth, False, Handler)
    End Sub

    Public Sub New(ByVal Name As String, ByVal IsCurrency As Boolean, ByVal Handler As KPIEventHandler)
        Me.New(Name, 100, IsCurrency, Handler)
    End Sub

    Public Sub New(ByVal Name As String, ByVal ColumnWidth As Integer, ByVal IsCurrency As Boolean, ByVal Handler As KPIEventHandler)
        _Name = Name
        _ColumnWidth = ColumnWidth
        _IsCurrency = IsCurrency

        _handler = Handler
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return _Name
        End Get
    End Property

    Public Property ColumnWidth() As Integer
        Get
            Return _ColumnWidth
        End Get
        Set(ByVal value As Integer)
            _ColumnWidth = value
        End Set
    End Property

    Public ReadOnly Property IsCurrency() As Boolean
        Get
            Return _IsCurrency
        End Get
    End Property

    Public ReadOnly Property Handler() As KPIEventHandler
        Get
            Return _handler
        End Get
    End Property

    ''' <summary>
    ''' The handler may be Nothing because the constructor does not check it, so callers of Handler
    ''' should test it before invoking.
    ''' </summary>
    Public Delegate Function KPIEventHandler(ByVal sender As Object, ByVal e As KPIEventHandlerEventArgs) As KPIReturnSet

    Public Class KPIEventHandlerEventArgs
        Inherits EventArgs

        ''' <summary>
        ''' The list is stored as given, not copied, so changes made by the handler or the caller
        ''' are seen by both.
        ''' </summary>
        Private _Objects As ArrayList
        Private _GroupField As IField
        Private _KPIName As String

        Public Sub New(ByVal KPIName As String, ByVal Objects As ArrayList, ByVal GroupField As IField)
            _Objects = Objects
            _GroupField = GroupField
            _KPIName = KPIName
        End Sub

        Public ReadOnly Property Objects() As ArrayList
            Get
                Return _Objects
            End Get
        End Property

        Public ReadOnly Property GroupField() As IField
            Get
                Return _GroupField
            End Get
        End Property

        Public ReadOnly Property KPIName() As String
            Get
                Return _KPIName
            End Get
        End Property
    End Class

    Public Class KPIReturnSet

        ''' <summary>
        ''' The dictionary is kept by reference and exposed as is, so callers can add to or change
        ''' the returned values.
        ''' </summary>
        Private _KPIValue As Dictionary(Of String, Double)

        Public Sub New(ByVal KPIValue As Dictionary(Of String, Double))
            _KPIValue = KPIValue
        End Sub

        Public ReadOnly Property KPIValue() As Dictionary(Of String, Double)
            Get
                Return _KPIValue
            End Get
        End Property

    End Class

End Class
