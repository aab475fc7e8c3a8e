' Stand-in for Infragistics.Win.FormattedLinkLabel.UltraFormattedTextEditor: a link label whose
' value is shown as text; clicking it raises LinkClicked with the editor's context (e.g. the grid
' cell it edits).
Namespace Infragistics.Win.FormattedLinkLabel

    Public Enum TreatValueAs
        Text
        FormattedText
        URL
    End Enum

    Public Class LinkClickedEventArgs
        Inherits EventArgs
        Public Sub New(ByVal LinkRef As String, ByVal Context As Object)
            Me.LinkRef = LinkRef
            Me.Context = Context
        End Sub
        Public ReadOnly Property LinkRef As String
        Public ReadOnly Property Context As Object
    End Class

    Public Class UltraFormattedTextEditor
        Inherits LinkLabel

        Public Event LinkClicked(ByVal sender As Object, ByVal e As LinkClickedEventArgs)

        Public Property TreatValueAs As TreatValueAs
        Public Property ScrollBarDisplayStyle As UltraWinScrollBar.ScrollBarDisplayStyle
        ''' <summary>What the link stands for (the grid cell it shows).</summary>
        Public Property Context As Object
        Public Property [ReadOnly] As Boolean

        Public Property Value As Object
            Get
                Return Text
            End Get
            Set(ByVal value As Object)
                Text = If(value Is Nothing, "", value.ToString)
            End Set
        End Property

        Protected Overrides Sub OnLinkClicked(ByVal e As LinkLabelLinkClickedEventArgs)
            MyBase.OnLinkClicked(e)
            RaiseEvent LinkClicked(Me, New LinkClickedEventArgs(Text, Context))
        End Sub

        ''' <summary>A click on the link this editor shows in a grid cell.</summary>
        Friend Sub ClickLink(ByVal Cell As Infragistics.Win.UltraWinGrid.UltraGridCell)
            Context = Cell
            RaiseEvent LinkClicked(Me, New LinkClickedEventArgs(Cell.Text, Context))
        End Sub
    End Class

End Namespace

Namespace Infragistics.Win.UltraWinScrollBar

    Public Enum ScrollBarDisplayStyle
        Automatic
        Always
        Never
        WhenNeeded
    End Enum

End Namespace
