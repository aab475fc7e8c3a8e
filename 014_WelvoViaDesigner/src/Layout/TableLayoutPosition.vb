' Holds a control's row, column and span within a table-style layout, defaulting to row 0, column
' 0 with a 1 by 1 span. The row and column getters defer to the parent control's field control
' whenever that control has a position other than -1. Span changes raise events carrying the old
' and new values. Serialize and Deserialize write and read these four values as attributes of a
' TableLayoutPosition element.
Namespace Layout
Partial Public Class TableLayoutPosition : Inherits LayoutPosition

#Region " Private Class Variables"
    Private _Row As Integer = 0
    Private _Column As Integer = 0
    Private _RowSpan As Integer = 1
    Private _ColumnSpan As Integer = 1
#End Region

#Region " Events"
    Public Event RowSpanChanged(ByVal sender As Object, ByVal e As LayoutPositionChangedEventArgs)
    Public Event ColumnSpanChanged(ByVal sender As Object, ByVal e As LayoutPositionChangedEventArgs)
#End Region

#Region " Constructors"
    Public Sub New()
    End Sub
    Public Sub New(ByVal Row As Integer, ByVal Column As Integer, ByVal RowSpan As Integer, ByVal ColumnSpan As Integer)
        _Row = Row
        _Column = Column
        _RowSpan = RowSpan
        _ColumnSpan = ColumnSpan
    End Sub
#End Region

#Region " Properties"
    Public Property Row() As Integer
        Get
            ' A FieldControl position of -1 means it was never placed. Any other value wins over
            ' _Row, so a value set here is hidden while the field control has its own row.
            If Not ParentControl Is Nothing AndAlso Not ParentControl.FieldControl Is Nothing Then
                Dim FControlRow As Integer = ParentControl.FieldControl.Row
                If FControlRow <> -1 Then  'Default was changed  because Layout position PK is 0
                    Return FControlRow
                End If
            End If

            Return _Row
        End Get
        Set(ByVal Value As Integer)
            _Row = Value
        End Set
    End Property
    Public Property Column() As Integer
        Get
            If Not ParentControl Is Nothing AndAlso Not ParentControl.FieldControl Is Nothing Then
                Dim FControlColumn As Integer = ParentControl.FieldControl.Column
                If FControlColumn <> -1 Then 'Default was changed  because Layout position PK is 0
                    Return FControlColumn
                End If
            End If

            Return _Column
        End Get
        Set(ByVal Value As Integer)
            _Column = Value
        End Set
    End Property
    ''' <summary>
    ''' Values of 0 or less, and values equal to the current span, are ignored with no event.
    ''' </summary>
    Public Property RowSpan() As Integer
        Get
            Return _RowSpan
        End Get
        Set(ByVal Value As Integer)
            If _RowSpan <> Value AndAlso Value > 0 Then
                Dim OldValue As Integer = _RowSpan
                _RowSpan = Value
                ' The sender is ParentControl rather than this position object.
                RaiseEvent RowSpanChanged(ParentControl, New LayoutPositionChangedEventArgs(OldValue, Value))
            End If
        End Set
    End Property
    Public Property ColumnSpan() As Integer
        Get
            Return _ColumnSpan
        End Get
        Set(ByVal Value As Integer)
            If _ColumnSpan <> Value AndAlso Value > 0 Then
                Dim OldValue As Integer = _ColumnSpan
                _ColumnSpan = Value
                RaiseEvent ColumnSpanChanged(ParentControl, New LayoutPositionChangedEventArgs(OldValue, Value))
            End If
        End Set
    End Property
#End Region

#Region " Persistance"
    Public Overrides Sub Serialize(ByRef xw As System.Xml.XmlWriter)
        xw.WriteStartElement("TableLayoutPosition")
        ' Reads through the getters, so a position taken from the field control is the one saved.
        xw.WriteAttributeString("Row", Me.Row)
        xw.WriteAttributeString("Column", Me.Column)
        xw.WriteAttributeString("RowSpan", Me.RowSpan)
        xw.WriteAttributeString("ColumnSpan", Me.ColumnSpan)
        xw.WriteEndElement()
    End Sub

    Public Overrides Sub Deserialize(ByRef reader As System.Xml.XmlReader)
        If reader.LocalName = "TableLayoutPosition" Then
            ' Attribute text is converted implicitly to Integer. The spans go through their
            ' setters, so loading raises span events and ignores non-positive spans.
            Me.Row = reader("Row")
            Me.Column = reader("Column")
            Me.RowSpan = reader("RowSpan")
            Me.ColumnSpan = reader("ColumnSpan")
        End If
    End Sub
#End Region

End Class


Public Class LayoutPositionChangedEventArgs : Inherits EventArgs
    ''' <summary>
    ''' Typed as Object so one event-args class can carry any kind of changed value.
    ''' </summary>
    Public OldValue As Object
    Public NewValue As Object
    Public Sub New(ByVal OldValue As Object, ByVal NewValue As Object)
        Me.OldValue = OldValue
        Me.NewValue = NewValue
    End Sub
End Class
End Namespace
