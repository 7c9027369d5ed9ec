' Stand-in for MindFusion.Diagramming, written from the DiagramControl's calls: the items of a
' diagram (nodes and links), the shapes of nodes and the enumerations the control names.

Namespace MindFusion.Diagramming

    Public Enum ArrowHead
        None
        Arrow
        BackSlash
        BowArrow
        Circle
        DoubleArrow
        Pentagon
        PointerArrow
        Quill
        Reversed
        RevTriangle
        RevWithCirc
        RevWithLine
        Rhombus
        Slash
        Tetragon
        Triangle
    End Enum

    ''' <summary>Straight, curved, or at right angles.</summary>
    Public Enum LinkStyle
        Polyline
        Bezier
        Cascading
    End Enum

    ''' <summary>A link's text level, or turned along the link.</summary>
    Public Enum LinkTextStyle
        Center
        Rotate
    End Enum

    ''' <summary>What the left mouse button does in a DiagramView (see there).</summary>
    Public Enum Behavior
        DoNothing
        Modify
        FlowChart
        LinkShapes
        DrawControls
    End Enum

    ''' <summary>The handles of a selected node that may be used.</summary>
    <Flags()>
    Public Enum AdjustmentHandles
        None = 0
        ResizeTopLeft = 1
        ResizeTopRight = 2
        ResizeBottomRight = 4
        ResizeBottomLeft = 8
        ResizeTopCenter = 16
        ResizeMiddleRight = 32
        ResizeBottomCenter = 64
        ResizeMiddleLeft = 128
        Move = 256
        ''' <summary>Accepted; nodes here do not turn.</summary>
        Rotate = 512
        All = 1023
    End Enum

    ''' <summary>A selected ControlNode is marked by a hatched band.</summary>
    Public Enum HandlesStyle
        HatchHandles
    End Enum

    ''' <summary>The mouse over a hosted control goes to the control.</summary>
    Public Enum ControlMouseAction
        ForwardEvents
    End Enum

    Public Enum DelKeyAction
        None
        DeleteSelectedItems
    End Enum

    ''' <summary>Kept for the designer; the middle and right buttons do not pan here.</summary>
    Public Enum MouseButtonActions
        None
        Pan
    End Enum

    ''' <summary>Kept for the designer.</summary>
    Public Enum ModificationStart
        SelectedOnly
    End Enum

    Public Class NodeEventArgs
        Inherits EventArgs

        Public Sub New(node As DiagramNode, mousePosition As PointF)
            Me.Node = node
            Me.MousePosition = mousePosition
        End Sub

        Public ReadOnly Property Node As DiagramNode

        ''' <summary>Document units.</summary>
        Public ReadOnly Property MousePosition As PointF

    End Class

    Public Class LinkEventArgs
        Inherits EventArgs

        Public Sub New(link As DiagramLink, mousePosition As PointF)
            Me.Link = link
            Me.MousePosition = mousePosition
        End Sub

        Public ReadOnly Property Link As DiagramLink

        ''' <summary>Document units.</summary>
        Public ReadOnly Property MousePosition As PointF

    End Class

    ''' <summary>One stroke of a shape, in coordinates from 0 to 100 across the node.</summary>
    <Serializable()>
    Public MustInherit Class ElementTemplate

        Friend Property StartPoint As PointF
        Friend Property EndPoint As PointF

        ''' <summary>A point in 0..100 coordinates mapped into <paramref name="bounds"/>.</summary>
        Friend Shared Function Map(p As PointF, bounds As RectangleF) As PointF
            Return New PointF(bounds.X + p.X * bounds.Width / 100, bounds.Y + p.Y * bounds.Height / 100)
        End Function

    End Class

    <Serializable()>
    Public Class LineTemplate
        Inherits ElementTemplate

        Public Sub New(x1 As Single, y1 As Single, x2 As Single, y2 As Single)
            StartPoint = New PointF(x1, y1)
            EndPoint = New PointF(x2, y2)
        End Sub

    End Class

    ''' <summary>
    ''' The look of a ShapeNode: an outline, filled and framed; decorations drawn over the fill; an
    ''' optional text area, drawn as well, around which the text goes (else in the whole node).
    ''' </summary>
    <Serializable()>
    Public Class Shape

        Private _displayName As String

        Public Sub New(outline As ElementTemplate(), decorations As ElementTemplate(), textArea As ElementTemplate(),
                       fillMode As FillMode, id As String)
            Me.Outline = If(outline, {})
            Me.Decorations = If(decorations, {})
            Me.TextArea = textArea
            Me.FillMode = fillMode
            Me.Id = id
        End Sub

        Public Property Id As String

        ''' <summary>The name shown to people; the Id when none was given.</summary>
        Public Property DisplayName As String
            Get
                Return If(String.IsNullOrEmpty(_displayName), Id, _displayName)
            End Get
            Set(value As String)
                _displayName = value
            End Set
        End Property

        Friend ReadOnly Property Outline As ElementTemplate()
        Friend ReadOnly Property Decorations As ElementTemplate()
        Friend ReadOnly Property TextArea As ElementTemplate()
        Friend ReadOnly Property FillMode As FillMode

        ''' <summary>A new plain rectangle.</summary>
        Friend Shared Function CreateRectangle() As Shape
            Return New Shape({New LineTemplate(0, 0, 100, 0), New LineTemplate(100, 0, 100, 100),
                              New LineTemplate(100, 100, 0, 100), New LineTemplate(0, 100, 0, 0)},
                             Nothing, Nothing, FillMode.Winding, "Rectangle")
        End Function

        Friend Function CreateOutlinePath(bounds As RectangleF) As GraphicsPath
            Dim path As GraphicsPath = CreatePath(Outline, bounds)
            path.FillMode = FillMode
            path.CloseAllFigures()
            Return path
        End Function

        ''' <summary>The decorations and the strokes of the text area.</summary>
        Friend Function CreateDecorationPath(bounds As RectangleF) As GraphicsPath
            Return CreatePath(Decorations.Concat(If(TextArea, {})).ToArray(), bounds)
        End Function

        Friend Function GetTextBounds(bounds As RectangleF) As RectangleF
            If TextArea Is Nothing OrElse TextArea.Length = 0 Then Return bounds
            Dim points As PointF() = TextArea.SelectMany(
                Function(t) {ElementTemplate.Map(t.StartPoint, bounds), ElementTemplate.Map(t.EndPoint, bounds)}).ToArray()
            Return RectangleF.FromLTRB(points.Min(Function(p) p.X), points.Min(Function(p) p.Y),
                                       points.Max(Function(p) p.X), points.Max(Function(p) p.Y))
        End Function

        ''' <summary>Strokes that meet form one figure; a stroke that starts elsewhere starts a new one.</summary>
        Private Shared Function CreatePath(elements As ElementTemplate(), bounds As RectangleF) As GraphicsPath
            Dim path As New GraphicsPath()
            Dim lastEnd As PointF? = Nothing
            For Each element As ElementTemplate In elements
                Dim a As PointF = ElementTemplate.Map(element.StartPoint, bounds)
                If lastEnd.HasValue AndAlso lastEnd.Value <> a Then path.StartFigure()
                lastEnd = ElementTemplate.Map(element.EndPoint, bounds)
                path.AddLine(a, lastEnd.Value)
            Next
            Return path
        End Function

    End Class

    ''' <summary>
    ''' What nodes and links share. Changing a property that is drawn repaints the diagram's views
    ''' and marks it Dirty (the enabled handles excepted).
    ''' </summary>
    Public MustInherit Class DiagramItem

        ''' <summary>The diagram the item was made for or added to.</summary>
        Friend Owner As Diagram
        ''' <summary>Whether the item is in its Owner's Nodes or Links.</summary>
        Friend IsInDiagram As Boolean

        Private _text As String = ""
        Private _font As Font
        Private _textColor As Color = Color.Black
        Private _brush As MindFusion.Drawing.Brush
        Private _pen As New MindFusion.Drawing.Pen(Color.Black, 0)
        Private _shadowOffsetX, _shadowOffsetY As Single
        Private _shadowColor As Color = Color.FromArgb(90, Color.Black)
        Private _visible As Boolean = True

        Protected Sub New(diagram As Diagram)
            Owner = diagram
            _font = If(diagram Is Nothing, Control.DefaultFont, diagram.Font)
            _shadowOffsetX = If(diagram Is Nothing, 1, diagram.ShadowOffsetX)
            _shadowOffsetY = If(diagram Is Nothing, 1, diagram.ShadowOffsetY)
        End Sub

        ''' <summary>The caller's own object; not written to files.</summary>
        Public Property Tag As Object

        Public Property HyperLink As String = ""

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                SetValue(_text, If(value, ""))
            End Set
        End Property

        Public Property Font As Font
            Get
                Return _font
            End Get
            Set(value As Font)
                SetValue(_font, value)
            End Set
        End Property

        Public Property TextColor As Color
            Get
                Return _textColor
            End Get
            Set(value As Color)
                SetValue(_textColor, value)
            End Set
        End Property

        ''' <summary>The fill of a node, of a link's arrowheads.</summary>
        Public Property Brush As MindFusion.Drawing.Brush
            Get
                Return _brush
            End Get
            Set(value As MindFusion.Drawing.Brush)
                SetValue(_brush, value)
            End Set
        End Property

        ''' <summary>The frame of a node, the line of a link.</summary>
        Public Property Pen As MindFusion.Drawing.Pen
            Get
                Return _pen
            End Get
            Set(value As MindFusion.Drawing.Pen)
                SetValue(_pen, value)
            End Set
        End Property

        ''' <summary>Document units; 0 and 0 draw no shadow.</summary>
        Public Property ShadowOffsetX As Single
            Get
                Return _shadowOffsetX
            End Get
            Set(value As Single)
                SetValue(_shadowOffsetX, value)
            End Set
        End Property

        Public Property ShadowOffsetY As Single
            Get
                Return _shadowOffsetY
            End Get
            Set(value As Single)
                SetValue(_shadowOffsetY, value)
            End Set
        End Property

        Public Property ShadowColor As Color
            Get
                Return _shadowColor
            End Get
            Set(value As Color)
                SetValue(_shadowColor, value)
            End Set
        End Property

        ''' <summary>A hidden item is neither drawn nor hit; links to a hidden node still are.</summary>
        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                SetValue(_visible, value)
            End Set
        End Property

        Public Sub ZTop()
            If IsInDiagram Then Owner.ChangeZOrder(Me, True)
        End Sub

        Public Sub ZBottom()
            If IsInDiagram Then Owner.ChangeZOrder(Me, False)
        End Sub

        ''' <summary>Stores a new value; the diagram repaints and, unless told otherwise, turns Dirty.</summary>
        Protected Sub SetValue(Of T)(ByRef field As T, value As T, Optional dirties As Boolean = True)
            If EqualityComparer(Of T).Default.Equals(field, value) Then Return
            field = value
            If IsInDiagram Then Owner.OnItemChanged(dirties)
        End Sub

        ''' <summary>Whether <paramref name="point"/> (document units) is on the item.</summary>
        Friend MustOverride Function HitTest(point As PointF, tolerance As Single) As Boolean

        ''' <summary>See Rendering.vb.</summary>
        Friend MustOverride Sub Draw(context As RenderContext)

    End Class

    Public MustInherit Class DiagramNode
        Inherits DiagramItem

        ''' <summary>The eight resize handles.</summary>
        Friend Shared ReadOnly ResizeHandles As AdjustmentHandles() = {
            AdjustmentHandles.ResizeTopLeft, AdjustmentHandles.ResizeTopCenter, AdjustmentHandles.ResizeTopRight,
            AdjustmentHandles.ResizeMiddleRight, AdjustmentHandles.ResizeBottomRight, AdjustmentHandles.ResizeBottomCenter,
            AdjustmentHandles.ResizeBottomLeft, AdjustmentHandles.ResizeMiddleLeft}
        Friend Const LeftHandles As AdjustmentHandles = AdjustmentHandles.ResizeTopLeft Or AdjustmentHandles.ResizeMiddleLeft Or AdjustmentHandles.ResizeBottomLeft
        Friend Const RightHandles As AdjustmentHandles = AdjustmentHandles.ResizeTopRight Or AdjustmentHandles.ResizeMiddleRight Or AdjustmentHandles.ResizeBottomRight
        Friend Const TopHandles As AdjustmentHandles = AdjustmentHandles.ResizeTopLeft Or AdjustmentHandles.ResizeTopCenter Or AdjustmentHandles.ResizeTopRight
        Friend Const BottomHandles As AdjustmentHandles = AdjustmentHandles.ResizeBottomLeft Or AdjustmentHandles.ResizeBottomCenter Or AdjustmentHandles.ResizeBottomRight

        Private _bounds As RectangleF
        Private _enabledHandles As AdjustmentHandles = AdjustmentHandles.All
        Private _transparent As Boolean
        Private _textFormat As New StringFormat() With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}

        Protected Sub New(diagram As Diagram)
            MyBase.New(diagram)
            Brush = New MindFusion.Drawing.SolidBrush(Color.FromArgb(225, 235, 250))
            _bounds = New RectangleF(PointF.Empty, If(diagram Is Nothing, New SizeF(25, 20), diagram.DefaultNodeSize))
        End Sub

        ''' <summary>Document units.</summary>
        Public Property Bounds As RectangleF
            Get
                Return _bounds
            End Get
            Set(value As RectangleF)
                SetValue(_bounds, value)
            End Set
        End Property

        ''' <summary>Moves the top left corner to (x, y).</summary>
        Public Sub Move(x As Single, y As Single)
            Bounds = New RectangleF(x, y, _bounds.Width, _bounds.Height)
        End Sub

        Public Property EnabledHandles As AdjustmentHandles
            Get
                Return _enabledHandles
            End Get
            Set(value As AdjustmentHandles)
                SetValue(_enabledHandles, value, dirties:=False)
            End Set
        End Property

        ''' <summary>Draws neither fill, frame nor shadow; text and image stay.</summary>
        Public Property Transparent As Boolean
            Get
                Return _transparent
            End Get
            Set(value As Boolean)
                SetValue(_transparent, value)
            End Set
        End Property

        ''' <summary>The text's alignment; callers change it in place.</summary>
        Public Property TextFormat As StringFormat
            Get
                Return _textFormat
            End Get
            Set(value As StringFormat)
                SetValue(_textFormat, If(value, New StringFormat()))
            End Set
        End Property

        Friend Function HandleEnabled(handle As AdjustmentHandles) As Boolean
            Return (_enabledHandles And handle) = handle
        End Function

        Friend Function GetHandlePoint(handle As AdjustmentHandles) As PointF
            Dim r As RectangleF = _bounds
            Dim x As Single = If((handle And LeftHandles) <> 0, r.Left, If((handle And RightHandles) <> 0, r.Right, r.Left + r.Width / 2))
            Dim y As Single = If((handle And TopHandles) <> 0, r.Top, If((handle And BottomHandles) <> 0, r.Bottom, r.Top + r.Height / 2))
            Return New PointF(x, y)
        End Function

        Friend Overrides Function HitTest(point As PointF, tolerance As Single) As Boolean
            Return _bounds.Contains(point)
        End Function

    End Class

    ''' <summary>A node drawn from a Shape; a new one has a rectangle of its own.</summary>
    Public Class ShapeNode
        Inherits DiagramNode

        Private _shape As Shape = MindFusion.Diagramming.Shape.CreateRectangle()
        Private _image As Image
        Private _imageAlign As MindFusion.Drawing.ImageAlign = MindFusion.Drawing.ImageAlign.Fit

        Public Sub New(diagram As Diagram)
            MyBase.New(diagram)
        End Sub

        Public Property Shape As Shape
            Get
                Return _shape
            End Get
            Set(value As Shape)
                SetValue(_shape, If(value, MindFusion.Diagramming.Shape.CreateRectangle()))
            End Set
        End Property

        Public Property Image As Image
            Get
                Return _image
            End Get
            Set(value As Image)
                SetValue(_image, value)
            End Set
        End Property

        Public Property ImageAlign As MindFusion.Drawing.ImageAlign
            Get
                Return _imageAlign
            End Get
            Set(value As MindFusion.Drawing.ImageAlign)
                SetValue(_imageAlign, value)
            End Set
        End Property

        ''' <summary>Kept and saved; nodes here do not turn.</summary>
        Public Property RotateText As Boolean

    End Class

    ''' <summary>A framed box with a caption bar.</summary>
    Public Class ContainerNode
        Inherits DiagramNode

        Private _caption As String = ""

        Public Sub New()
            MyBase.New(Nothing)
        End Sub

        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                SetValue(_caption, If(value, ""))
            End Set
        End Property

    End Class

    ''' <summary>A node whose control a DiagramView shows in it.</summary>
    Public Class ControlNode
        Inherits DiagramNode

        Private _control As Control

        Public Sub New(diagram As Diagram)
            MyBase.New(diagram)
        End Sub

        Public Property Control As Control
            Get
                Return _control
            End Get
            Set(value As Control)
                SetValue(_control, value)
            End Set
        End Property

    End Class

    ''' <summary>A line from one node to another, routed from the two nodes' bounds when drawn.</summary>
    Public Class DiagramLink
        Inherits DiagramItem

        Private _headShape As ArrowHead
        Private _baseShape As ArrowHead = ArrowHead.None
        Private _headPen As New MindFusion.Drawing.Pen(Color.Black, 0)
        Private _textStyle As LinkTextStyle = LinkTextStyle.Center

        ''' <summary>A link with the diagram's head shape, style and segment count.</summary>
        Friend Sub New(diagram As Diagram, origin As DiagramNode, destination As DiagramNode)
            MyBase.New(diagram)
            Me.Origin = origin
            Me.Destination = destination
            Brush = New MindFusion.Drawing.SolidBrush(Color.Black)
            _headShape = diagram.LinkHeadShape
            Style = diagram.LinkStyle
            SegmentCount = diagram.LinkSegments
        End Sub

        Friend ReadOnly Property Origin As DiagramNode
        Friend ReadOnly Property Destination As DiagramNode
        Friend Property Style As LinkStyle
        ''' <summary>Cascading: 2 gives one bend, otherwise two.</summary>
        Friend Property SegmentCount As Short

        ''' <summary>The figure at the destination.</summary>
        Public Property HeadShape As ArrowHead
            Get
                Return _headShape
            End Get
            Set(value As ArrowHead)
                SetValue(_headShape, value)
            End Set
        End Property

        ''' <summary>The figure at the origin.</summary>
        Public Property BaseShape As ArrowHead
            Get
                Return _baseShape
            End Get
            Set(value As ArrowHead)
                SetValue(_baseShape, value)
            End Set
        End Property

        ''' <summary>The outline of the end figures; their fill is Brush.</summary>
        Public Property HeadPen As MindFusion.Drawing.Pen
            Get
                Return _headPen
            End Get
            Set(value As MindFusion.Drawing.Pen)
                SetValue(_headPen, value)
            End Set
        End Property

        Public Property TextStyle As LinkTextStyle
            Get
                Return _textStyle
            End Get
            Set(value As LinkTextStyle)
                SetValue(_textStyle, value)
            End Set
        End Property

        ''' <summary>
        ''' The points drawn through, from the middles of the sides that face each other: the two
        ''' ends of a Polyline (clipped to the nodes instead), ends and control points of a Bezier,
        ''' ends and corners of a Cascading link.
        ''' </summary>
        Friend Function GetRoute() As PointF()
            Dim a As RectangleF = Origin.Bounds, b As RectangleF = Destination.Bounds
            Dim ca As New PointF(a.X + a.Width / 2, a.Y + a.Height / 2)
            Dim cb As New PointF(b.X + b.Width / 2, b.Y + b.Height / 2)
            If Style = LinkStyle.Polyline Then Return {ClipToBounds(a, cb), ClipToBounds(b, ca)}

            Dim horizontal As Boolean = Math.Abs(cb.X - ca.X) >= Math.Abs(cb.Y - ca.Y)
            Dim s, e As PointF
            If horizontal Then
                s = New PointF(If(cb.X >= ca.X, a.Right, a.Left), ca.Y)
                e = New PointF(If(cb.X >= ca.X, b.Left, b.Right), cb.Y)
            Else
                s = New PointF(ca.X, If(cb.Y >= ca.Y, a.Bottom, a.Top))
                e = New PointF(cb.X, If(cb.Y >= ca.Y, b.Top, b.Bottom))
            End If
            If Style = LinkStyle.Cascading AndAlso SegmentCount = 2 Then
                ' One bend: leave from a side, arrive from above or below (or the other way round).
                If horizontal Then
                    e = New PointF(cb.X, If(cb.Y >= ca.Y, b.Top, b.Bottom))
                    Return {s, New PointF(e.X, s.Y), e}
                End If
                e = New PointF(If(cb.X >= ca.X, b.Left, b.Right), cb.Y)
                Return {s, New PointF(s.X, e.Y), e}
            End If
            ' Two bends halfway (for a Bezier, its control points).
            If horizontal Then
                Dim middleX As Single = (s.X + e.X) / 2
                Return {s, New PointF(middleX, s.Y), New PointF(middleX, e.Y), e}
            End If
            Dim middleY As Single = (s.Y + e.Y) / 2
            Return {s, New PointF(s.X, middleY), New PointF(e.X, middleY), e}
        End Function

        ''' <summary>The route in straight pieces, a Bezier sampled.</summary>
        Friend Function GetPolyline() As PointF()
            Dim r As PointF() = GetRoute()
            If Style <> LinkStyle.Bezier Then Return r
            Return Enumerable.Range(0, 25).Select(
                Function(i)
                    Dim t As Single = i / 24.0F, u As Single = 1 - t
                    Dim k0 As Single = u * u * u, k1 As Single = 3 * u * u * t, k2 As Single = 3 * u * t * t, k3 As Single = t * t * t
                    Return New PointF(k0 * r(0).X + k1 * r(1).X + k2 * r(2).X + k3 * r(3).X,
                                      k0 * r(0).Y + k1 * r(1).Y + k2 * r(2).Y + k3 * r(3).Y)
                End Function).ToArray()
        End Function

        Friend Overrides Function HitTest(point As PointF, tolerance As Single) As Boolean
            Dim p As PointF() = GetPolyline()
            Return Enumerable.Range(1, p.Length - 1).Any(
                Function(i) DistanceToSegment(point, p(i - 1), p(i)) <= tolerance + Pen.Width / 2)
        End Function

        ''' <summary>Where the line from the middle of <paramref name="r"/> to <paramref name="target"/> leaves r.</summary>
        Private Shared Function ClipToBounds(r As RectangleF, target As PointF) As PointF
            Dim c As New PointF(r.X + r.Width / 2, r.Y + r.Height / 2)
            Dim dx As Single = target.X - c.X, dy As Single = target.Y - c.Y
            Dim f As Single = 1
            If dx <> 0 Then f = Math.Min(f, r.Width / 2 / Math.Abs(dx))
            If dy <> 0 Then f = Math.Min(f, r.Height / 2 / Math.Abs(dy))
            Return New PointF(c.X + dx * f, c.Y + dy * f)
        End Function

        Private Shared Function DistanceToSegment(p As PointF, a As PointF, b As PointF) As Single
            Dim dx As Single = b.X - a.X, dy As Single = b.Y - a.Y
            Dim lengthSquared As Single = dx * dx + dy * dy
            Dim t As Single = If(lengthSquared = 0, 0, Math.Max(0, Math.Min(1, ((p.X - a.X) * dx + (p.Y - a.Y) * dy) / lengthSquared)))
            Return CSng(Math.Sqrt((a.X + t * dx - p.X) ^ 2 + (a.Y + t * dy - p.Y) ^ 2))
        End Function

    End Class

End Namespace
