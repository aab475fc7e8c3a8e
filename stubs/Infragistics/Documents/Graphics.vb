' Stand-in for Infragistics.Documents.Graphics: the drawing surface a report page is drawn on (a
' System.Drawing.Graphics measured in points) and the font, image and brush wrappers reports use.

Namespace Infragistics.Documents.Graphics

    Public Class Graphics
        Friend ReadOnly Target As System.Drawing.Graphics

        ''' <summary>
        ''' Report pages are laid out in points (1/72 inch): device pixels scaled by dpi / 72 (a
        ''' point page unit would misplace text under Mono's GDI+). Set anew for each page: Mono's
        ''' printer hands every page the same Graphics.
        ''' </summary>
        Public Sub New(ByVal graphics As System.Drawing.Graphics)
            Target = graphics
            Target.ResetTransform()
            Target.PageUnit = GraphicsUnit.Pixel
            Target.ScaleTransform(Target.DpiX / 72.0F, Target.DpiY / 72.0F)
        End Sub

        Public Sub Scale(ByVal sx As Single, ByVal sy As Single)
            Target.ScaleTransform(sx, sy)
        End Sub

        Public Sub Translate(ByVal dx As Single, ByVal dy As Single)
            Target.TranslateTransform(dx, dy)
        End Sub
    End Class

    Public Class Font
        Friend ReadOnly Value As System.Drawing.Font

        Public Sub New(ByVal font As System.Drawing.Font)
            Value = font
        End Sub
    End Class

    Public Class Image
        Friend ReadOnly Value As System.Drawing.Image

        Public Sub New(ByVal image As System.Drawing.Image)
            Value = image
        End Sub
    End Class

    Public Class Brush
        Friend ReadOnly Color As Color

        Friend Sub New(ByVal color As Color)
            Me.Color = color
        End Sub
    End Class

    Public NotInheritable Class Fonts
        Public Shared ReadOnly Property Arial As New Font(New System.Drawing.Font("Arial", 10))
    End Class

    Public NotInheritable Class Brushes
        Public Shared ReadOnly Property Black As New Brush(Color.Black)
    End Class

End Namespace
