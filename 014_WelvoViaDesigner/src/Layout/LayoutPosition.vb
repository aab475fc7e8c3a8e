Imports System.Xml

Namespace Layout
    Public MustInherit Class LayoutPosition
        ''' <summary>
        ''' The parent control object
        ''' </summary>
        ''' <remarks></remarks>
        Private _ParentControl As ControlItem
        Friend Property ParentControl() As ControlItem
            Get
                Return _ParentControl
            End Get
            Set(ByVal Value As ControlItem)
                _ParentControl = Value
            End Set
        End Property

        ''' <summary>
        ''' Abstract serialization method
        ''' </summary>
        ''' <param name="xw"></param>
        ''' <remarks></remarks>
        Public MustOverride Sub Serialize(ByRef xw As XmlWriter)

        ''' <summary>
        ''' Abstract deserialization method
        ''' </summary>
        ''' <param name="reader"></param>
        ''' <remarks></remarks>
        Public MustOverride Sub Deserialize(ByRef reader As XmlReader)

    End Class
End Namespace
