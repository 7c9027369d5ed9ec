' Stand-in for MindFusion.Diagramming (namespace MindFusion.Drawing), written from the
' DiagramControl's calls: the brushes, the pen and the image alignment its items use.

Namespace MindFusion.Drawing

    ''' <summary>
    ''' A fill: of a node, of a link's arrowheads or of the diagram's background.
    ''' </summary>
    Public MustInherit Class Brush

        ''' <summary>A GDI+ brush for filling <paramref name="bounds"/>; the caller disposes it.</summary>
        Friend MustOverride Function CreateGdiBrush(ByVal bounds As RectangleF) As System.Drawing.Brush

        ''' <summary>The one colour that stands for the brush, e.g. as a pen's colour.</summary>
        Friend MustOverride ReadOnly Property MainColor() As Color

    End Class

    ''' <summary>A fill of one colour.</summary>
    Public Class SolidBrush
        Inherits Brush

        Private _color As Color

        Public Sub New(ByVal color As Color)
            _color = color
        End Sub

        Public Property Color() As Color
            Get
                Return _color
            End Get
            Set(ByVal value As Color)
                _color = value
            End Set
        End Property

        Friend Overrides Function CreateGdiBrush(ByVal bounds As RectangleF) As System.Drawing.Brush
            Return New System.Drawing.SolidBrush(_color)
        End Function

        Friend Overrides ReadOnly Property MainColor() As Color
            Get
                Return _color
            End Get
        End Property

    End Class

    ''' <summary>A fill that blends from one colour to another at an angle (degrees).</summary>
    Public Class LinearGradientBrush
        Inherits Brush

        Private _colors As Color()
        Private _angle As Single

        Public Sub New(ByVal color1 As Color, ByVal color2 As Color, ByVal angle As Single)
            _colors = New Color() {color1, color2}
            _angle = angle
        End Sub

        ''' <summary>The two colours, start first.</summary>
        Public Property LinearColors() As Color()
            Get
                Return CType(_colors.Clone(), Color())
            End Get
            Set(ByVal value As Color())
                If value Is Nothing OrElse value.Length < 2 Then Throw New ArgumentException("Two colours are needed.")
                _colors = New Color() {value(0), value(1)}
            End Set
        End Property

        Public Property Angle() As Single
            Get
                Return _angle
            End Get
            Set(ByVal value As Single)
                _angle = value
            End Set
        End Property

        Friend Overrides Function CreateGdiBrush(ByVal bounds As RectangleF) As System.Drawing.Brush
            ' GDI+ refuses a gradient over an empty rectangle.
            If bounds.Width <= 0 OrElse bounds.Height <= 0 Then Return New System.Drawing.SolidBrush(_colors(0))
            Return New System.Drawing.Drawing2D.LinearGradientBrush(bounds, _colors(0), _colors(1), _angle)
        End Function

        Friend Overrides ReadOnly Property MainColor() As Color
            Get
                Return _colors(0)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' An outline: a brush and a width in document units (0 draws one pixel wide).
    ''' </summary>
    Public Class Pen

        Private _brush As Brush
        Private _width As Single

        Public Sub New(ByVal brush As Brush, ByVal width As Single)
            _brush = brush
            _width = width
        End Sub

        Friend Sub New(ByVal color As Color, ByVal width As Single)
            Me.New(New SolidBrush(color), width)
        End Sub

        Public Property Brush() As Brush
            Get
                Return _brush
            End Get
            Set(ByVal value As Brush)
                _brush = value
            End Set
        End Property

        Public Property Width() As Single
            Get
                Return _width
            End Get
            Set(ByVal value As Single)
                _width = value
            End Set
        End Property

        ''' <summary>The colour of the pen's brush (black without a brush).</summary>
        Public ReadOnly Property Color() As Color
            Get
                If _brush Is Nothing Then Return Color.Black
                Return _brush.MainColor
            End Get
        End Property

        ''' <summary>
        ''' A GDI+ pen for a drawing scaled by <paramref name="pixelsPerUnit"/>; it is at least one
        ''' pixel wide. The caller disposes it.
        ''' </summary>
        Friend Function CreateGdiPen(ByVal pixelsPerUnit As Single) As System.Drawing.Pen
            Dim w As Single = Math.Max(_width, 1.0F / pixelsPerUnit)
            Return New System.Drawing.Pen(Me.Color, w)
        End Function

    End Class

    ''' <summary>Where a node's image goes within the node.</summary>
    Public Enum ImageAlign
        ''' <summary>As large as fits, keeping its proportions, centred.</summary>
        Fit
        ''' <summary>Stretched over the whole node.</summary>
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
