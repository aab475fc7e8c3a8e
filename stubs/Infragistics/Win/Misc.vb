' Stand-in for Infragistics.Win.Misc.UltraLabel and Infragistics.Win.UltraWinToolTip: a label whose
' Appearance sets its alignment and colours, and a tool-tip manager giving controls titled tips.
Imports System.ComponentModel

Namespace Infragistics.Win.Misc

    ''' <summary>
    ''' Assigning Appearance to UltraLabel copies its horizontal alignment and non-empty colours
    ''' onto the WinForms label; UltraToolTipManager builds one WinForms ToolTip per control from an
    ''' UltraToolTipInfo, uses the manager's ToolTipImage when the info's image is Default, and
    ''' disposes those tips with itself.
    ''' </summary>
    Public Class UltraLabel
        Inherits Label

        Private _appearance As New Appearance

        Public Property Appearance As Appearance
            Get
                Return _appearance
            End Get
            Set(ByVal value As Appearance)
                _appearance = value
                If value.TextHAlign <> HAlign.Default Then TextAlign = If(value.TextHAlign = HAlign.Center, ContentAlignment.TopCenter, If(value.TextHAlign = HAlign.Right, ContentAlignment.TopRight, ContentAlignment.TopLeft))
                If Not value.ForeColor.IsEmpty Then ForeColor = value.ForeColor
                If Not value.BackColor.IsEmpty Then BackColor = value.BackColor
            End Set
        End Property
    End Class

End Namespace

Namespace Infragistics.Win.UltraWinToolTip

    Public Class UltraToolTipInfo
        Public Sub New(ByVal toolTipText As String, ByVal toolTipImage As ToolTipImage, ByVal toolTipTitle As String, ByVal enabled As DefaultableBoolean)
            Me.ToolTipText = toolTipText
            Me.ToolTipImage = toolTipImage
            Me.ToolTipTitle = toolTipTitle
            Me.Enabled = enabled
        End Sub
        Public Property ToolTipText As String
        Public Property ToolTipImage As ToolTipImage
        Public Property ToolTipTitle As String
        Public Property Enabled As DefaultableBoolean
    End Class

    Public Class UltraToolTipManager
        Inherits Component

        Private ReadOnly _tips As New List(Of ToolTip)

        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        Public Property ContainingControl As Control
        ''' <summary>The icon of tips whose own image is Default.</summary>
        Public Property ToolTipImage As ToolTipImage

        ''' <summary>Each control gets its own tip, since a tip's title is shared by its controls.</summary>
        Public Sub SetUltraToolTip(ByVal control As Control, ByVal info As UltraToolTipInfo)
            If info.Enabled = DefaultableBoolean.False Then Return
            Dim image = If(info.ToolTipImage = ToolTipImage.Default, ToolTipImage, info.ToolTipImage)
            Dim tip As New ToolTip With {.ToolTipTitle = info.ToolTipTitle,
                                         .ToolTipIcon = If(image = ToolTipImage.Warning, ToolTipIcon.Warning, If(image = ToolTipImage.Error, ToolTipIcon.Error, If(image = ToolTipImage.Info, ToolTipIcon.Info, ToolTipIcon.None)))}
            tip.SetToolTip(control, info.ToolTipText)
            _tips.Add(tip)
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then _tips.ForEach(Sub(t) t.Dispose())
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
