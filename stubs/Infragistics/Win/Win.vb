' Stand-in for Infragistics.Win (the shared part of the Infragistics WinForms controls): the
' Appearance property holder, the value list used by combo editors, and the shared enums.
Imports System.ComponentModel

Namespace Infragistics.Win

    Public Enum DefaultableBoolean
        [Default]
        [True]
        [False]
    End Enum

    Public Enum UIElementBorderStyle
        [Default]
        None
        Solid
        Dotted
    End Enum

    Public Enum GradientStyle
        None
        Horizontal
        Vertical
    End Enum

    Public Enum GradientAlignment
        [Default]
        Element
    End Enum

    Public Enum TextTrimming
        [Default]
        None
        EllipsisCharacter
    End Enum

    Public Enum HeaderStyle
        [Default]
        Standard
        WindowsXPCommand
        WindowsVista
    End Enum

    Public Enum HAlign
        [Default]
        Left
        Center
        Right
    End Enum

    Public Enum DropDownStyle
        [Default]
        DropDown
        DropDownList
    End Enum

    Public Enum ValueListSortStyle
        None
        Ascending
        Descending
    End Enum

    Public Enum ToolTipImage
        [Default]
        None
        Info
        Warning
        [Error]
    End Enum

    Public Enum EmbeddableElementDisplayStyle
        [Default]
        Standard
    End Enum

    ''' <summary>
    ''' Colours and text settings of a grid part, label or bar; the controls read the few they draw.
    ''' </summary>
    Public Class Appearance
        ''' <summary>
        ''' These properties only store values and raise no change notice, so a control that already
        ''' read them is not redrawn when they change. In Infragistics, changing an Appearance
        ''' property makes the controls using it repaint.
        ''' </summary>
        Public Property BackColor As Color
        Public Property BackColor2 As Color
        Public Property BorderColor As Color
        Public Property ForeColor As Color
        Public Property BackGradientStyle As GradientStyle
        Public Property BackGradientAlignment As GradientAlignment
        Public Property TextTrimming As TextTrimming
        Public Property TextHAlign As HAlign

        Public Property TextHAlignAsString As String
            Get
                Return TextHAlign.ToString()
            End Get
            Set(ByVal value As String)
                TextHAlign = CType([Enum].Parse(GetType(HAlign), value, True), HAlign)
            End Set
        End Property

        Friend ReadOnly Property Alignment As DataGridViewContentAlignment
            Get
                Select Case TextHAlign
                    Case HAlign.Right : Return DataGridViewContentAlignment.MiddleRight
                    Case HAlign.Center : Return DataGridViewContentAlignment.MiddleCenter
                    Case Else : Return DataGridViewContentAlignment.MiddleLeft
                End Select
            End Get
        End Property
    End Class

    ''' <summary>
    ''' One entry of a combo editor: the value it stands for and the text shown.
    ''' </summary>
    Public Class ValueListItem
        Private ReadOnly _owner As ValueListItemsCollection
        Private ReadOnly _displayText As String

        Friend Sub New(ByVal owner As ValueListItemsCollection, ByVal dataValue As Object, ByVal displayText As String)
            _owner = owner
            Me.DataValue = dataValue
            _displayText = displayText
        End Sub

        Public Property DataValue As Object

        ''' <summary>
        ''' The given text, else the editor's DisplayMember of the value, else the value's text.
        ''' </summary>
        Public ReadOnly Property DisplayText As String
            Get
                If _displayText IsNot Nothing Then Return _displayText
                If DataValue Is Nothing Then Return ""
                Dim member As String = _owner.DisplayMember
                If Not String.IsNullOrEmpty(member) Then
                    Dim pd As PropertyDescriptor = TypeDescriptor.GetProperties(DataValue).Find(member, True)
                    If pd IsNot Nothing Then Return Convert.ToString(pd.GetValue(DataValue))
                End If
                Return DataValue.ToString()
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return DisplayText
        End Function
    End Class

    Public Class ValueListItemsCollection
        Inherits System.Collections.ObjectModel.Collection(Of ValueListItem)

        Private ReadOnly _displayMember As Func(Of String)

        Friend Sub New(ByVal displayMember As Func(Of String))
            _displayMember = displayMember
        End Sub

        Friend ReadOnly Property DisplayMember As String
            Get
                Return _displayMember()
            End Get
        End Property

        Public Overloads Function Add(ByVal dataValue As Object, Optional ByVal displayText As String = Nothing) As ValueListItem
            Dim item As New ValueListItem(Me, dataValue, displayText)
            MyBase.Add(item)
            Return item
        End Function
    End Class

    ''' <summary>A collection that tells its owner (a bar, a group, a tab control) when members come and go.</summary>
    Public MustInherit Class OwnedCollection(Of T)
        Inherits System.Collections.ObjectModel.Collection(Of T)

        Public Sub AddRange(ByVal members As T())
            For Each m In members
                Add(m)
            Next
        End Sub

        Friend MustOverride Sub Attach(ByVal member As T, ByVal index As Integer)
        Friend MustOverride Sub Detach(ByVal member As T, ByVal index As Integer)

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As T)
            MyBase.InsertItem(index, item)
            Attach(item, index)
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            Detach(Me(index), index)
            MyBase.RemoveItem(index)
        End Sub

        Protected Overrides Sub ClearItems()
            For i As Integer = Count - 1 To 0 Step -1
                Detach(Me(i), i)
            Next
            MyBase.ClearItems()
        End Sub
    End Class

End Namespace
