' Stand-in for MindFusion.Diagramming (namespace MindFusion.Drawing), written from the
' DiagramControl's calls: the brushes, the pen and the image alignment of diagram items.

Namespace MindFusion.Drawing

    ''' <summary>A fill: of a node, of a link's arrowheads, of the background.</summary>
    Public MustInherit Class Brush

        ''' <summary>A GDI+ brush over <paramref name="bounds"/>; the caller disposes it.</summary>
        Friend MustOverride Function CreateGdiBrush(bounds As RectangleF) As System.Drawing.Brush

        ''' <summary>The one colour that stands for the brush, e.g. as a pen's Color.</summary>
        Friend MustOverride ReadOnly Property MainColor As Color

    End Class

    Public Class SolidBrush
        Inherits Brush

        Public Sub New(color As Color)
            Me.Color = color
        End Sub

        Public Property Color As Color

        Friend Overrides Function CreateGdiBrush(bounds As RectangleF) As System.Drawing.Brush
            Return New System.Drawing.SolidBrush(Color)
        End Function

        Friend Overrides ReadOnly Property MainColor As Color
            Get
                Return Color
            End Get
        End Property

    End Class

    ''' <summary>A blend from the first colour to the second at an angle in degrees.</summary>
    Public Class LinearGradientBrush
        Inherits Brush

        Public Sub New(color1 As Color, color2 As Color, angle As Single)
            LinearColors = {color1, color2}
            Me.Angle = angle
        End Sub

        Public Property LinearColors As Color()

        Public Property Angle As Single

        Friend Overrides Function CreateGdiBrush(bounds As RectangleF) As System.Drawing.Brush
            ' GDI+ refuses a gradient over an empty rectangle.
            If bounds.Width <= 0 OrElse bounds.Height <= 0 Then Return New System.Drawing.SolidBrush(LinearColors(0))
            Return New System.Drawing.Drawing2D.LinearGradientBrush(bounds, LinearColors(0), LinearColors(1), Angle)
        End Function

        Friend Overrides ReadOnly Property MainColor As Color
            Get
                Return LinearColors(0)
            End Get
        End Property

    End Class

    ''' <summary>An outline: a brush and a width in document units (0 is one pixel wide).</summary>
    Public Class Pen

        Public Sub New(brush As Brush, width As Single)
            Me.Brush = brush
            Me.Width = width
        End Sub

        Friend Sub New(color As Color, width As Single)
            Me.New(New SolidBrush(color), width)
        End Sub

        Public Property Brush As Brush

        Public Property Width As Single

        Public ReadOnly Property Color As Color
            Get
                Return If(Brush Is Nothing, Color.Black, Brush.MainColor)
            End Get
        End Property

        ''' <summary>A GDI+ pen, at least one pixel wide at <paramref name="pixelsPerUnit"/>; the caller disposes it.</summary>
        Friend Function CreateGdiPen(pixelsPerUnit As Single) As System.Drawing.Pen
            Return New System.Drawing.Pen(Color, Math.Max(Width, 1 / pixelsPerUnit))
        End Function

    End Class

    ''' <summary>Where a node's image goes: Fit keeps its proportions, Stretch fills the node.</summary>
    Public Enum ImageAlign
        Fit
        Stretch
        Center
        TopLeft
        TopCenter
        TopRight
        MiddleLeft
        MiddleRight
        BottomLeft
        BottomCenter
        BottomRight
    End Enum

End Namespace
