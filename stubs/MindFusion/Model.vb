' Stand-in for MindFusion.Diagramming, written from the DiagramControl's calls: the items of a
' diagram (nodes and links), the shapes of nodes and the enumerations the control names.

Namespace MindFusion.Diagramming

#Region "Enumerations"

    ''' <summary>The figure drawn at an end of a link.</summary>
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

    ''' <summary>How a link runs: straight, curved, or at right angles.</summary>
    Public Enum LinkStyle
        Polyline
        Bezier
        Cascading
    End Enum

    ''' <summary>How a link's text is laid: level, or turned along the link.</summary>
    Public Enum LinkTextStyle
        Center
        Rotate
    End Enum

    ''' <summary>What dragging the mouse in a DiagramView does.</summary>
    Public Enum Behavior
        ''' <summary>Items can be clicked and selected but not changed.</summary>
        DoNothing
        ''' <summary>Dragging moves nodes; dragging on empty space selects by a frame.</summary>
        Modify
        ''' <summary>Dragging on empty space draws a node, from one node to another a link.</summary>
        FlowChart
        ''' <summary>As FlowChart.</summary>
        LinkShapes
        ''' <summary>Dragging on empty space draws a node that hosts a Button.</summary>
        DrawControls
    End Enum

    ''' <summary>The handles of a selected node that can be used (flags).</summary>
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
        ''' <summary>Accepted but not drawn: nodes here do not turn.</summary>
        Rotate = 512
        All = 1023
    End Enum

    ''' <summary>How a selected node that hosts a control is marked.</summary>
    Public Enum HandlesStyle
        HatchHandles
    End Enum

    ''' <summary>What happens to mouse input over a hosted control: it goes to the control.</summary>
    Public Enum ControlMouseAction
        ForwardEvents
    End Enum

    ''' <summary>What the Del key does in a DiagramView.</summary>
    Public Enum DelKeyAction
        None
        DeleteSelectedItems
    End Enum

    ''' <summary>Kept for the designer; the middle and right buttons do not pan here.</summary>
    Public Enum MouseButtonActions
        None
        Pan
    End Enum

    ''' <summary>Kept for the designer: a node is moved or resized through its selection.</summary>
    Public Enum ModificationStart
        SelectedOnly
    End Enum

#End Region

#Region "Event arguments"

    Public Class NodeEventArgs
        Inherits EventArgs

        Private ReadOnly _node As DiagramNode
        Private ReadOnly _mousePosition As PointF

        Public Sub New(ByVal node As DiagramNode, ByVal mousePosition As PointF)
            _node = node
            _mousePosition = mousePosition
        End Sub

        Public ReadOnly Property Node() As DiagramNode
            Get
                Return _node
            End Get
        End Property

        ''' <summary>Where the mouse was, in document units.</summary>
        Public ReadOnly Property MousePosition() As PointF
            Get
                Return _mousePosition
            End Get
        End Property

    End Class

    Public Class LinkEventArgs
        Inherits EventArgs

        Private ReadOnly _link As DiagramLink
        Private ReadOnly _mousePosition As PointF

        Public Sub New(ByVal link As DiagramLink, ByVal mousePosition As PointF)
            _link = link
            _mousePosition = mousePosition
        End Sub

        Public ReadOnly Property Link() As DiagramLink
            Get
                Return _link
            End Get
        End Property

        ''' <summary>Where the mouse was, in document units.</summary>
        Public ReadOnly Property MousePosition() As PointF
            Get
                Return _mousePosition
            End Get
        End Property

    End Class

#End Region

#Region "Shapes"

    ''' <summary>One stroke of a shape, in coordinates from 0 to 100 across the node.</summary>
    <Serializable()>
    Public MustInherit Class ElementTemplate

        ''' <summary>Start of the stroke in 0..100 coordinates.</summary>
        Friend MustOverride ReadOnly Property StartPoint() As PointF

        ''' <summary>End of the stroke in 0..100 coordinates.</summary>
        Friend MustOverride ReadOnly Property EndPoint() As PointF

        ''' <summary>Maps a point in 0..100 coordinates into <paramref name="bounds"/>.</summary>
        Friend Shared Function Map(ByVal p As PointF, ByVal bounds As RectangleF) As PointF
            Return New PointF(bounds.X + p.X * bounds.Width / 100.0F, bounds.Y + p.Y * bounds.Height / 100.0F)
        End Function

    End Class

    ''' <summary>A straight stroke from (x1, y1) to (x2, y2), both in 0..100 coordinates.</summary>
    <Serializable()>
    Public Class LineTemplate
        Inherits ElementTemplate

        Private ReadOnly _start As PointF
        Private ReadOnly _end As PointF

        Public Sub New(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
            _start = New PointF(x1, y1)
            _end = New PointF(x2, y2)
        End Sub

        Friend Overrides ReadOnly Property StartPoint() As PointF
            Get
                Return _start
            End Get
        End Property

        Friend Overrides ReadOnly Property EndPoint() As PointF
            Get
                Return _end
            End Get
        End Property

    End Class

    ''' <summary>
    ''' The look of a ShapeNode: an outline that is filled and framed, decorations drawn over the
    ''' fill, and an optional text area, all made of strokes in 0..100 coordinates.
    ''' </summary>
    <Serializable()>
    Public Class Shape

        Private ReadOnly _outline As ElementTemplate()
        Private ReadOnly _decorations As ElementTemplate()
        Private ReadOnly _textArea As ElementTemplate()
        Private ReadOnly _fillMode As System.Drawing.Drawing2D.FillMode
        Private _id As String
        Private _displayName As String

        Public Sub New(ByVal outline As ElementTemplate(), ByVal decorations As ElementTemplate(),
                       ByVal textArea As ElementTemplate(), ByVal fillMode As System.Drawing.Drawing2D.FillMode,
                       ByVal id As String)
            _outline = If(outline, New ElementTemplate() {})
            _decorations = If(decorations, New ElementTemplate() {})
            _textArea = textArea
            _fillMode = fillMode
            _id = id
        End Sub

        Public Property Id() As String
            Get
                Return _id
            End Get
            Set(ByVal value As String)
                _id = value
            End Set
        End Property

        ''' <summary>The name shown to people; the Id when none was given.</summary>
        Public Property DisplayName() As String
            Get
                If String.IsNullOrEmpty(_displayName) Then Return _id
                Return _displayName
            End Get
            Set(ByVal value As String)
                _displayName = value
            End Set
        End Property

        Friend ReadOnly Property Outline() As ElementTemplate()
            Get
                Return _outline
            End Get
        End Property

        Friend ReadOnly Property Decorations() As ElementTemplate()
            Get
                Return _decorations
            End Get
        End Property

        ''' <summary>The strokes around the text area, or Nothing when the text uses the whole node.</summary>
        Friend ReadOnly Property TextArea() As ElementTemplate()
            Get
                Return _textArea
            End Get
        End Property

        Friend ReadOnly Property FillMode() As System.Drawing.Drawing2D.FillMode
            Get
                Return _fillMode
            End Get
        End Property

        ''' <summary>The plain rectangle a new ShapeNode starts with; each call makes a new one.</summary>
        Friend Shared Function CreateRectangle() As Shape
            Dim outline As ElementTemplate() = {
                New LineTemplate(0, 0, 100, 0), New LineTemplate(100, 0, 100, 100),
                New LineTemplate(100, 100, 0, 100), New LineTemplate(0, 100, 0, 0)}
            Dim result As New Shape(outline, Nothing, Nothing, System.Drawing.Drawing2D.FillMode.Winding, "Rectangle")
            Return result
        End Function

        ''' <summary>The outline as closed figures within <paramref name="bounds"/>.</summary>
        Friend Function CreateOutlinePath(ByVal bounds As RectangleF) As System.Drawing.Drawing2D.GraphicsPath
            Dim path As System.Drawing.Drawing2D.GraphicsPath = CreatePath(_outline, bounds)
            path.FillMode = _fillMode
            path.CloseAllFigures()
            Return path
        End Function

        ''' <summary>The decorations as open figures within <paramref name="bounds"/>.</summary>
        Friend Function CreateDecorationPath(ByVal bounds As RectangleF) As System.Drawing.Drawing2D.GraphicsPath
            Return CreatePath(_decorations, bounds)
        End Function

        ''' <summary>The rectangle the text goes in: around the text area, else the whole node.</summary>
        Friend Function GetTextBounds(ByVal bounds As RectangleF) As RectangleF
            If _textArea Is Nothing OrElse _textArea.Length = 0 Then Return bounds
            Dim points As New List(Of PointF)
            For Each element As ElementTemplate In _textArea
                points.Add(ElementTemplate.Map(element.StartPoint, bounds))
                points.Add(ElementTemplate.Map(element.EndPoint, bounds))
            Next
            Dim left As Single = points.Min(Function(p) p.X)
            Dim top As Single = points.Min(Function(p) p.Y)
            Return RectangleF.FromLTRB(left, top, points.Max(Function(p) p.X), points.Max(Function(p) p.Y))
        End Function

        ''' <summary>Joins strokes that meet into one figure and starts a new figure where they do not.</summary>
        Private Shared Function CreatePath(ByVal elements As ElementTemplate(), ByVal bounds As RectangleF) As System.Drawing.Drawing2D.GraphicsPath
            Dim path As New System.Drawing.Drawing2D.GraphicsPath()
            Dim lastEnd As PointF? = Nothing
            For Each element As ElementTemplate In elements
                Dim a As PointF = ElementTemplate.Map(element.StartPoint, bounds)
                Dim b As PointF = ElementTemplate.Map(element.EndPoint, bounds)
                If lastEnd.HasValue AndAlso Not (lastEnd.Value = a) Then path.StartFigure()
                path.AddLine(a, b)
                lastEnd = b
            Next
            Return path
        End Function

    End Class

#End Region

#Region "Items"

    ''' <summary>
    ''' What nodes and links share: text, colours, shadow, visibility and place in the z-order.
    ''' Changing a property marks the diagram as changed (Dirty) and repaints its views.
    ''' </summary>
    Public MustInherit Class DiagramItem

        ''' <summary>The diagram the item was made for or added to.</summary>
        Friend Owner As Diagram

        ''' <summary>Whether the item is in its Owner's Nodes or Links now.</summary>
        Friend IsInDiagram As Boolean

        Private _tag As Object
        Private _text As String = ""
        Private _hyperLink As String = ""
        Private _font As Font
        Private _textColor As Color = Color.Black
        Private _brush As MindFusion.Drawing.Brush
        Private _pen As MindFusion.Drawing.Pen = New MindFusion.Drawing.Pen(Color.Black, 0)
        Private _shadowOffsetX As Single
        Private _shadowOffsetY As Single
        Private _shadowColor As Color = Color.FromArgb(90, Color.Black)
        Private _visible As Boolean = True

        Protected Sub New(ByVal diagram As Diagram)
            Owner = diagram
            If diagram Is Nothing Then
                _font = Control.DefaultFont
                _shadowOffsetX = 1
                _shadowOffsetY = 1
            Else
                _font = diagram.Font
                _shadowOffsetX = diagram.ShadowOffsetX
                _shadowOffsetY = diagram.ShadowOffsetY
            End If
        End Sub

        ''' <summary>The caller's own object; not written to files.</summary>
        Public Property Tag() As Object
            Get
                Return _tag
            End Get
            Set(ByVal value As Object)
                _tag = value
            End Set
        End Property

        Public Property Text() As String
            Get
                Return _text
            End Get
            Set(ByVal value As String)
                SetValue(_text, If(value, ""))
            End Set
        End Property

        Public Property HyperLink() As String
            Get
                Return _hyperLink
            End Get
            Set(ByVal value As String)
                SetValue(_hyperLink, If(value, ""))
            End Set
        End Property

        Public Property Font() As Font
            Get
                Return _font
            End Get
            Set(ByVal value As Font)
                SetValue(_font, value)
            End Set
        End Property

        Public Property TextColor() As Color
            Get
                Return _textColor
            End Get
            Set(ByVal value As Color)
                SetValue(_textColor, value)
            End Set
        End Property

        ''' <summary>The fill: of a node's body, of a link's arrowheads.</summary>
        Public Property Brush() As MindFusion.Drawing.Brush
            Get
                Return _brush
            End Get
            Set(ByVal value As MindFusion.Drawing.Brush)
                SetValue(_brush, value)
            End Set
        End Property

        ''' <summary>The outline: of a node's shape, of a link's line.</summary>
        Public Property Pen() As MindFusion.Drawing.Pen
            Get
                Return _pen
            End Get
            Set(ByVal value As MindFusion.Drawing.Pen)
                SetValue(_pen, value)
            End Set
        End Property

        ''' <summary>Shadow offset in document units; 0 and 0 draw no shadow.</summary>
        Public Property ShadowOffsetX() As Single
            Get
                Return _shadowOffsetX
            End Get
            Set(ByVal value As Single)
                SetValue(_shadowOffsetX, value)
            End Set
        End Property

        Public Property ShadowOffsetY() As Single
            Get
                Return _shadowOffsetY
            End Get
            Set(ByVal value As Single)
                SetValue(_shadowOffsetY, value)
            End Set
        End Property

        Public Property ShadowColor() As Color
            Get
                Return _shadowColor
            End Get
            Set(ByVal value As Color)
                SetValue(_shadowColor, value)
            End Set
        End Property

        ''' <summary>A hidden item is neither drawn nor hit by the mouse; links to it still are.</summary>
        Public Property Visible() As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal value As Boolean)
                SetValue(_visible, value)
            End Set
        End Property

        ''' <summary>Puts the item above all others.</summary>
        Public Sub ZTop()
            If IsInDiagram Then Owner.ChangeZOrder(Me, True)
        End Sub

        ''' <summary>Puts the item below all others.</summary>
        Public Sub ZBottom()
            If IsInDiagram Then Owner.ChangeZOrder(Me, False)
        End Sub

        ''' <summary>Stores a property value and reports the change to the diagram.</summary>
        Protected Sub SetValue(Of T)(ByRef field As T, ByVal value As T)
            field = value
            Changed()
        End Sub

        Friend Sub Changed()
            If IsInDiagram Then Owner.OnItemChanged(Me)
        End Sub

        ''' <summary>Whether <paramref name="point"/> (document units) is on the item.</summary>
        Friend MustOverride Function HitTest(ByVal point As PointF, ByVal tolerance As Single) As Boolean

        ''' <summary>Draws the item (see Rendering.vb).</summary>
        Friend MustOverride Sub Draw(ByVal context As RenderContext)

    End Class

    ''' <summary>A box on the diagram; links join two nodes.</summary>
    Public MustInherit Class DiagramNode
        Inherits DiagramItem

        ''' <summary>The eight resize handles, clockwise from the top left.</summary>
        Friend Shared ReadOnly ResizeHandles As AdjustmentHandles() = {
            AdjustmentHandles.ResizeTopLeft, AdjustmentHandles.ResizeTopCenter, AdjustmentHandles.ResizeTopRight,
            AdjustmentHandles.ResizeMiddleRight, AdjustmentHandles.ResizeBottomRight, AdjustmentHandles.ResizeBottomCenter,
            AdjustmentHandles.ResizeBottomLeft, AdjustmentHandles.ResizeMiddleLeft}

        Private _bounds As RectangleF
        Private _enabledHandles As AdjustmentHandles = AdjustmentHandles.All
        Private _transparent As Boolean
        Private _textFormat As New StringFormat()

        Protected Sub New(ByVal diagram As Diagram)
            MyBase.New(diagram)
            Brush = New MindFusion.Drawing.SolidBrush(Color.FromArgb(225, 235, 250))
            _textFormat.Alignment = StringAlignment.Center
            _textFormat.LineAlignment = StringAlignment.Center
            Dim size As SizeF = If(diagram Is Nothing, New SizeF(25, 20), diagram.DefaultNodeSize)
            _bounds = New RectangleF(PointF.Empty, size)
        End Sub

        ''' <summary>Place and size in document units.</summary>
        Public Property Bounds() As RectangleF
            Get
                Return _bounds
            End Get
            Set(ByVal value As RectangleF)
                SetValue(_bounds, value)
            End Set
        End Property

        ''' <summary>Moves the top left corner to (x, y), keeping the size.</summary>
        Public Sub Move(ByVal x As Single, ByVal y As Single)
            Bounds = New RectangleF(x, y, _bounds.Width, _bounds.Height)
        End Sub

        Public Property EnabledHandles() As AdjustmentHandles
            Get
                Return _enabledHandles
            End Get
            Set(ByVal value As AdjustmentHandles)
                SetValue(_enabledHandles, value)
            End Set
        End Property

        ''' <summary>A transparent node draws neither fill, frame nor shadow; its text and image stay.</summary>
        Public Property Transparent() As Boolean
            Get
                Return _transparent
            End Get
            Set(ByVal value As Boolean)
                SetValue(_transparent, value)
            End Set
        End Property

        ''' <summary>Alignment of the text; the caller may change the object in place.</summary>
        Public Property TextFormat() As StringFormat
            Get
                Return _textFormat
            End Get
            Set(ByVal value As StringFormat)
                SetValue(_textFormat, If(value, New StringFormat()))
            End Set
        End Property

        ''' <summary>Whether the handle may be used: its flag is set in EnabledHandles.</summary>
        Friend Function HandleEnabled(ByVal handle As AdjustmentHandles) As Boolean
            Return (_enabledHandles And handle) = handle
        End Function

        ''' <summary>Where a resize handle sits on the node's frame.</summary>
        Friend Function GetHandlePoint(ByVal handle As AdjustmentHandles) As PointF
            Dim r As RectangleF = _bounds
            Dim x As Single = r.Left + r.Width / 2
            Dim y As Single = r.Top + r.Height / 2
            Select Case handle
                Case AdjustmentHandles.ResizeTopLeft, AdjustmentHandles.ResizeMiddleLeft, AdjustmentHandles.ResizeBottomLeft
                    x = r.Left
                Case AdjustmentHandles.ResizeTopRight, AdjustmentHandles.ResizeMiddleRight, AdjustmentHandles.ResizeBottomRight
                    x = r.Right
            End Select
            Select Case handle
                Case AdjustmentHandles.ResizeTopLeft, AdjustmentHandles.ResizeTopCenter, AdjustmentHandles.ResizeTopRight
                    y = r.Top
                Case AdjustmentHandles.ResizeBottomLeft, AdjustmentHandles.ResizeBottomCenter, AdjustmentHandles.ResizeBottomRight
                    y = r.Bottom
            End Select
            Return New PointF(x, y)
        End Function

        Friend Overrides Function HitTest(ByVal point As PointF, ByVal tolerance As Single) As Boolean
            Return _bounds.Contains(point)
        End Function

    End Class

    ''' <summary>A node drawn from a Shape, with text and an optional image.</summary>
    Public Class ShapeNode
        Inherits DiagramNode

        Private _shape As Shape = MindFusion.Diagramming.Shape.CreateRectangle()
        Private _image As Image
        Private _imageAlign As MindFusion.Drawing.ImageAlign = MindFusion.Drawing.ImageAlign.Fit
        Private _rotateText As Boolean

        Public Sub New(ByVal diagram As Diagram)
            MyBase.New(diagram)
        End Sub

        ''' <summary>A new node has a rectangle of its own.</summary>
        Public Property Shape() As Shape
            Get
                Return _shape
            End Get
            Set(ByVal value As Shape)
                SetValue(_shape, If(value, MindFusion.Diagramming.Shape.CreateRectangle()))
            End Set
        End Property

        Public Property Image() As Image
            Get
                Return _image
            End Get
            Set(ByVal value As Image)
                SetValue(_image, value)
            End Set
        End Property

        Public Property ImageAlign() As MindFusion.Drawing.ImageAlign
            Get
                Return _imageAlign
            End Get
            Set(ByVal value As MindFusion.Drawing.ImageAlign)
                SetValue(_imageAlign, value)
            End Set
        End Property

        ''' <summary>Kept and saved; nodes here do not turn, so it changes nothing drawn.</summary>
        Public Property RotateText() As Boolean
            Get
                Return _rotateText
            End Get
            Set(ByVal value As Boolean)
                SetValue(_rotateText, value)
            End Set
        End Property

    End Class

    ''' <summary>A framed box with a caption bar.</summary>
    Public Class ContainerNode
        Inherits DiagramNode

        Private _caption As String = ""

        Public Sub New()
            MyBase.New(Nothing)
        End Sub

        Public Property Caption() As String
            Get
                Return _caption
            End Get
            Set(ByVal value As String)
                SetValue(_caption, If(value, ""))
            End Set
        End Property

    End Class

    ''' <summary>A node that hosts a Windows Forms control; a DiagramView shows the control in it.</summary>
    Public Class ControlNode
        Inherits DiagramNode

        Private _control As Control

        Public Sub New(ByVal diagram As Diagram)
            MyBase.New(diagram)
        End Sub

        Public Property Control() As Control
            Get
                Return _control
            End Get
            Set(ByVal value As Control)
                SetValue(_control, value)
            End Set
        End Property

    End Class

    ''' <summary>
    ''' A line from one node to another with a figure at either end; its route follows from the two
    ''' nodes' bounds and its style each time it is drawn.
    ''' </summary>
    Public Class DiagramLink
        Inherits DiagramItem

        Private ReadOnly _origin As DiagramNode
        Private ReadOnly _destination As DiagramNode
        Private _headShape As ArrowHead
        Private _baseShape As ArrowHead = ArrowHead.None
        Private _headPen As MindFusion.Drawing.Pen = New MindFusion.Drawing.Pen(Color.Black, 0)
        Private _textStyle As LinkTextStyle = LinkTextStyle.Center
        Private _style As LinkStyle
        Private _segmentCount As Short

        Friend Sub New(ByVal diagram As Diagram, ByVal origin As DiagramNode, ByVal destination As DiagramNode)
            MyBase.New(diagram)
            _origin = origin
            _destination = destination
            Brush = New MindFusion.Drawing.SolidBrush(Color.Black)
            _headShape = diagram.LinkHeadShape
            _style = diagram.LinkStyle
            _segmentCount = diagram.LinkSegments
        End Sub

        Friend ReadOnly Property Origin() As DiagramNode
            Get
                Return _origin
            End Get
        End Property

        Friend ReadOnly Property Destination() As DiagramNode
            Get
                Return _destination
            End Get
        End Property

        ''' <summary>The figure at the destination end.</summary>
        Public Property HeadShape() As ArrowHead
            Get
                Return _headShape
            End Get
            Set(ByVal value As ArrowHead)
                SetValue(_headShape, value)
            End Set
        End Property

        ''' <summary>The figure at the origin end.</summary>
        Public Property BaseShape() As ArrowHead
            Get
                Return _baseShape
            End Get
            Set(ByVal value As ArrowHead)
                SetValue(_baseShape, value)
            End Set
        End Property

        ''' <summary>The outline of both end figures; their fill is the link's Brush.</summary>
        Public Property HeadPen() As MindFusion.Drawing.Pen
            Get
                Return _headPen
            End Get
            Set(ByVal value As MindFusion.Drawing.Pen)
                SetValue(_headPen, value)
            End Set
        End Property

        Public Property TextStyle() As LinkTextStyle
            Get
                Return _textStyle
            End Get
            Set(ByVal value As LinkTextStyle)
                SetValue(_textStyle, value)
            End Set
        End Property

        Friend Property Style() As LinkStyle
            Get
                Return _style
            End Get
            Set(ByVal value As LinkStyle)
                SetValue(_style, value)
            End Set
        End Property

        ''' <summary>For Cascading links: 2 gives one bend, 3 or more two bends.</summary>
        Friend Property SegmentCount() As Short
            Get
                Return _segmentCount
            End Get
            Set(ByVal value As Short)
                SetValue(_segmentCount, value)
            End Set
        End Property

        ''' <summary>
        ''' The points the link is drawn through: two for a Polyline, start, two control points
        ''' and end for a Bezier, the corners for a Cascading link.
        ''' </summary>
        Friend Function GetRoute() As PointF()
            Dim a As RectangleF = _origin.Bounds
            Dim b As RectangleF = _destination.Bounds
            Dim ca As New PointF(a.X + a.Width / 2, a.Y + a.Height / 2)
            Dim cb As New PointF(b.X + b.Width / 2, b.Y + b.Height / 2)
            Dim horizontal As Boolean = Math.Abs(cb.X - ca.X) >= Math.Abs(cb.Y - ca.Y)
            ' Start and end in the middle of the two sides that face each other.
            Dim s, e As PointF
            If horizontal Then
                s = New PointF(If(cb.X >= ca.X, a.Right, a.Left), ca.Y)
                e = New PointF(If(cb.X >= ca.X, b.Left, b.Right), cb.Y)
            Else
                s = New PointF(ca.X, If(cb.Y >= ca.Y, a.Bottom, a.Top))
                e = New PointF(cb.X, If(cb.Y >= ca.Y, b.Top, b.Bottom))
            End If

            Select Case _style
                Case LinkStyle.Bezier
                    If horizontal Then
                        Dim mx As Single = (s.X + e.X) / 2
                        Return New PointF() {s, New PointF(mx, s.Y), New PointF(mx, e.Y), e}
                    End If
                    Dim my As Single = (s.Y + e.Y) / 2
                    Return New PointF() {s, New PointF(s.X, my), New PointF(e.X, my), e}

                Case LinkStyle.Cascading
                    If _segmentCount = 2 Then
                        ' One bend: leave sideways, arrive from above or below (or the other way round).
                        If horizontal Then
                            e = New PointF(cb.X, If(cb.Y >= ca.Y, b.Top, b.Bottom))
                            Return New PointF() {s, New PointF(e.X, s.Y), e}
                        End If
                        e = New PointF(If(cb.X >= ca.X, b.Left, b.Right), cb.Y)
                        Return New PointF() {s, New PointF(s.X, e.Y), e}
                    End If
                    If horizontal Then
                        Dim mx As Single = (s.X + e.X) / 2
                        Return New PointF() {s, New PointF(mx, s.Y), New PointF(mx, e.Y), e}
                    End If
                    Dim middleY As Single = (s.Y + e.Y) / 2
                    Return New PointF() {s, New PointF(s.X, middleY), New PointF(e.X, middleY), e}

                Case Else
                    Return New PointF() {ClipToBounds(a, cb), ClipToBounds(b, ca)}
            End Select
        End Function

        ''' <summary>The route as straight pieces (a Bezier sampled), for hit tests and text.</summary>
        Friend Function GetPolyline() As PointF()
            Dim route As PointF() = GetRoute()
            If _style <> LinkStyle.Bezier OrElse route.Length <> 4 Then Return route
            Dim points(24) As PointF
            For i As Integer = 0 To 24
                Dim t As Single = i / 24.0F
                Dim u As Single = 1 - t
                Dim k0 As Single = u * u * u, k1 As Single = 3 * u * u * t, k2 As Single = 3 * u * t * t, k3 As Single = t * t * t
                points(i) = New PointF(k0 * route(0).X + k1 * route(1).X + k2 * route(2).X + k3 * route(3).X,
                                       k0 * route(0).Y + k1 * route(1).Y + k2 * route(2).Y + k3 * route(3).Y)
            Next
            Return points
        End Function

        Friend Overrides Function HitTest(ByVal point As PointF, ByVal tolerance As Single) As Boolean
            Dim points As PointF() = GetPolyline()
            Dim reach As Single = tolerance + Pen.Width / 2
            For i As Integer = 1 To points.Length - 1
                If DistanceToSegment(point, points(i - 1), points(i)) <= reach Then Return True
            Next
            Return False
        End Function

        ''' <summary>Where the line from the middle of <paramref name="r"/> towards <paramref name="target"/> leaves r.</summary>
        Private Shared Function ClipToBounds(ByVal r As RectangleF, ByVal target As PointF) As PointF
            Dim c As New PointF(r.X + r.Width / 2, r.Y + r.Height / 2)
            Dim dx As Single = target.X - c.X
            Dim dy As Single = target.Y - c.Y
            If dx = 0 AndAlso dy = 0 Then Return c
            Dim fx As Single = If(dx = 0, Single.MaxValue, r.Width / 2 / Math.Abs(dx))
            Dim fy As Single = If(dy = 0, Single.MaxValue, r.Height / 2 / Math.Abs(dy))
            Dim f As Single = Math.Min(1, Math.Min(fx, fy))
            Return New PointF(c.X + dx * f, c.Y + dy * f)
        End Function

        Friend Shared Function DistanceToSegment(ByVal p As PointF, ByVal a As PointF, ByVal b As PointF) As Single
            Dim dx As Single = b.X - a.X
            Dim dy As Single = b.Y - a.Y
            Dim lengthSquared As Single = dx * dx + dy * dy
            Dim t As Single = 0
            If lengthSquared > 0 Then t = Math.Max(0, Math.Min(1, ((p.X - a.X) * dx + (p.Y - a.Y) * dy) / lengthSquared))
            Dim nx As Single = a.X + t * dx - p.X
            Dim ny As Single = a.Y + t * dy - p.Y
            Return CSng(Math.Sqrt(nx * nx + ny * ny))
        End Function

    End Class

#End Region

End Namespace
