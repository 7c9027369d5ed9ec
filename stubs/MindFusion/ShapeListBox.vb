' Stand-in for MindFusion.Diagramming (namespace MindFusion.Diagramming.WinForms), written from the
' DiagramControl's calls: a list of shapes to drag onto a DiagramView.

Namespace MindFusion.Diagramming.WinForms

    ''' <summary>
    ''' Lists its Shapes by display name, each with a small picture. Dragging an entry starts a drag
    ''' of that Shape, which a DiagramView turns into a ShapeNode.
    ''' </summary>
    Public Class ShapeListBox
        Inherits ListBox

        ''' <summary>The drag data format of a shape.</summary>
        Friend Shared ReadOnly DataFormat As String = GetType(Shape).FullName

        ''' <summary>The shape a ShapeListBox is dragging, while the drag lasts.</summary>
        Friend Shared DraggedShape As Shape

        Private _shapes As Shape() = {}
        Private _pressIndex As Integer = -1
        Private _pressPoint As Point

        Public Sub New()
            DrawMode = DrawMode.OwnerDrawFixed
            ItemHeight = 36
        End Sub

        Public Property Shapes As Shape()
            Get
                Return _shapes
            End Get
            Set(value As Shape())
                _shapes = If(value, {})
                BeginUpdate()
                Items.Clear()
                For Each shape As Shape In _shapes
                    Items.Add(shape.DisplayName)
                Next
                EndUpdate()
            End Set
        End Property

        Protected Overrides Sub OnDrawItem(e As DrawItemEventArgs)
            e.DrawBackground()
            If e.Index >= 0 AndAlso e.Index < _shapes.Length Then
                Dim shape As Shape = _shapes(e.Index)
                Dim g As Graphics = e.Graphics
                Dim side As Integer = e.Bounds.Height - 8
                Dim picture As New RectangleF(e.Bounds.X + 4, e.Bounds.Y + 4, side, side)
                g.SmoothingMode = SmoothingMode.AntiAlias
                Using outline As GraphicsPath = shape.CreateOutlinePath(picture), decorations As GraphicsPath = shape.CreateDecorationPath(picture)
                    g.FillPath(Brushes.White, outline)
                    g.DrawPath(Pens.Black, outline)
                    If decorations.PointCount > 0 Then g.DrawPath(Pens.Black, decorations)
                End Using
                Dim textBounds As New Rectangle(e.Bounds.X + side + 12, e.Bounds.Y, Math.Max(0, e.Bounds.Width - side - 12), e.Bounds.Height)
                TextRenderer.DrawText(g, shape.DisplayName, e.Font, textBounds, e.ForeColor,
                                      TextFormatFlags.Left Or TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
            End If
            e.DrawFocusRectangle()
            MyBase.OnDrawItem(e)
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            _pressIndex = If(e.Button = MouseButtons.Left, IndexFromPoint(e.Location), -1)
            _pressPoint = e.Location
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If _pressIndex < 0 OrElse _pressIndex >= _shapes.Length OrElse e.Button <> MouseButtons.Left Then Return
            Dim dragSize As Size = SystemInformation.DragSize
            If Math.Abs(e.X - _pressPoint.X) < dragSize.Width AndAlso Math.Abs(e.Y - _pressPoint.Y) < dragSize.Height Then Return
            Dim shape As Shape = _shapes(_pressIndex)
            _pressIndex = -1
            DraggedShape = shape
            Try
                DoDragDrop(New DataObject(DataFormat, shape), DragDropEffects.Copy)
            Finally
                DraggedShape = Nothing
            End Try
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            _pressIndex = -1
        End Sub

    End Class

End Namespace
