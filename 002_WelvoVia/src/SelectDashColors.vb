''' <summary>
''' Lets the user pick four dashboard colors (top, bottom, summary and title text) and shows a live
''' preview. Each color is held in a private field and mirrored onto a swatch panel's BackColor by
''' its property setter. Clicking a swatch opens the shared color chooser seeded with that swatch's
''' color, stores the result through the matching property, then refreshes the preview. The preview
''' paint handler reads the swatch panels rather than the fields, so a value shows only after its
''' setter has run. The getters fill unset colors with system defaults on first read.
''' </summary>
Public Class SelectDashColors
    Inherits BaseDialog

    Private _Color1 As Color
    Private _Color2 As Color
    Private _Color3 As Color
    Private _TextColor As Color
    Public Property Color1() As Color
        Get
            ' An unset Color field is Color.Empty, whose Name is "0"; only when Color1, Color2 and
            ' TextColor are all still unset are all four fields filled with system defaults, with
            ' Color3 copying Color1.
            If _Color1.Name = "0" AndAlso _Color2.Name = "0" AndAlso _TextColor.Name = "0" Then
                _Color1 = SystemColors.Control
                _Color2 = SystemColors.ControlLightLight
                _Color3 = _Color1
                _TextColor = SystemColors.ControlText
            End If
            Return _Color1
        End Get
        Set(ByVal Value As Color)
            _Color1 = Value
            ' The swatch's BackColor is what the preview paints from, so the setter must update
            ' it.
            pnlColorTop.BackColor = Color1
        End Set
    End Property
    Public Property Color2() As Color
        Get
            If _Color1.Name = "0" AndAlso _Color2.Name = "0" AndAlso _TextColor.Name = "0" Then
                _Color1 = SystemColors.Control
                _Color2 = SystemColors.ControlLightLight
                _Color3 = _Color1
                _TextColor = SystemColors.ControlText
            End If
            Return _Color2
        End Get
        Set(ByVal Value As Color)
            _Color2 = Value
            pnlColorBottom.BackColor = Color2
        End Set
    End Property
    Public Property Color3() As Color
        Get
            ' An unset Color3 falls back to whatever _Color1 holds at that moment, which may
            ' itself still be empty.
            If _Color3.Name = "0" Then
                _Color3 = _Color1
            End If
            Return _Color3
        End Get
        Set(ByVal Value As Color)
            _Color3 = Value
            pnlColorSummary.BackColor = Color3
        End Set
    End Property
    Public Property TextColor() As Color
        Get
            ' Unlike the Color1 and Color2 getters, this leaves _Color3 unset; the Color3 getter
            ' later falls back to _Color1 instead.
            If _Color1.Name = "0" AndAlso _Color2.Name = "0" AndAlso _TextColor.Name = "0" Then
                _Color1 = SystemColors.Control
                _Color2 = SystemColors.ControlLightLight
                _TextColor = SystemColors.ControlText
            End If
            Return _TextColor
        End Get
        Set(ByVal Value As Color)
            _TextColor = Value
            pnlTitleText.BackColor = TextColor
        End Set
    End Property
    Private Sub pnlColorTop_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pnlColorTop.Click
        ' Seeding the chooser with the swatch's current color makes the dialog open on the
        ' existing choice.
        Me.colorChooser.Color = pnlColorTop.BackColor
        Me.colorChooser.ShowDialog()
        Me.Color1 = colorChooser.Color
        ' Refresh invalidates the preview, so its Paint handler redraws with the new swatch color.
        pnlPreview.Refresh()
    End Sub

    Private Sub pnlColorBottom_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pnlColorBottom.Click
        Me.colorChooser.Color = pnlColorBottom.BackColor
        Me.colorChooser.ShowDialog()
        Me.Color2 = colorChooser.Color
        pnlPreview.Refresh()
    End Sub
    Private Sub pnlColorSummary_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pnlColorSummary.Click
        Me.colorChooser.Color = pnlColorSummary.BackColor
        Me.colorChooser.ShowDialog()
        Me.Color3 = colorChooser.Color
        pnlPreview.Refresh()
    End Sub
    Private Sub pnlTitleText_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pnlTitleText.Click
        Me.colorChooser.Color = pnlTitleText.BackColor
        Me.colorChooser.ShowDialog()
        Me.TextColor = colorChooser.Color
        pnlPreview.Refresh()
    End Sub
    ''' <summary>
    ''' Paint the preview.
    ''' </summary>

    Private Sub pnlPreview_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlPreview.Paint
        Dim dColor1 As Color = Me.pnlColorTop.BackColor

        Dim dColor2 As Color = Me.pnlColorBottom.BackColor
        Dim rect As New Rectangle(0, 0, pnlPreview.Width, pnlPreview.Height)
        ' An angle of 90 degrees runs the gradient vertically, from dColor1 at the top edge to
        ' dColor2 at the bottom.
        Dim liner As New Drawing2D.LinearGradientBrush(rect, dColor1, dColor2, 90)

        e.Graphics.FillRectangle(liner, New RectangleF(0, 0, pnlPreview.Width, pnlPreview.Height))
        liner.Dispose()

        ' The title label's text takes the color of the text swatch.
        Me.Label9.ForeColor = Me.pnlTitleText.BackColor
    End Sub
End Class
