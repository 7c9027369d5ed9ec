' Stand-in for MindFusion.Diagramming (namespace MindFusion.Diagramming.WinForms), written from the
' DiagramControl's calls: the control that shows a diagram at a zoom, scrolls it, and edits it
' with mouse and keyboard according to its Behavior.

Namespace MindFusion.Diagramming.WinForms

    ''' <summary>
    ''' Shows a Diagram. The left button by Behavior: Modify moves nodes, and frames a selection on
    ''' empty space; FlowChart and LinkShapes draw a ShapeNode on empty space and a link from one
    ''' node to another (a node is moved there by its frame); DrawControls draws a node hosting a
    ''' Button; DoNothing only selects. A selected node's handles resize it. A click raises NodeClicked
    ''' or LinkClicked, a double click NodeDoubleClicked. The right button selects and clicks what it
    ''' is on before the base class opens the ContextMenuStrip. Del deletes the selection. A shape
    ''' dropped from a ShapeListBox becomes a ShapeNode.
    ''' </summary>
    Public Class DiagramView
        Inherits ScrollableControl

        ''' <summary>Pixel distances: before a press becomes a drag; of the band along a node's frame
        ''' that moves it when links are drawn; between a ControlNode's frame and its control; by
        ''' which a link may be missed; the smallest node drawn.</summary>
        Private Const DragThreshold As Integer = 4, FrameBand As Single = 5, ControlInset As Integer = 4,
                      HitTolerance As Single = 4, MinimumNodePixels As Single = 8

        Private Enum Gesture
            None
            MoveNodes
            ResizeNode
            DrawNode
            DrawLink
            SelectFrame
        End Enum

        Private _diagram As Diagram
        Private _behavior As Behavior = Behavior.LinkShapes
        Private _zoomFactor As Single = 100
        Private _hosted As New List(Of Control)
        ' The left-button gesture under way.
        Private _pressed, _dragging As Boolean
        Private _gesture As Gesture
        Private _pressItem As DiagramItem
        Private _pressPoint As Point
        Private _pressDoc, _currentDoc As PointF
        Private _handle As AdjustmentHandles
        Private ReadOnly _startBounds As New Dictionary(Of DiagramNode, RectangleF)

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or
                     ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            AutoScroll = True
        End Sub

        Public Property Diagram As Diagram
            Get
                Return _diagram
            End Get
            Set(value As Diagram)
                If _diagram IsNot Nothing Then RemoveHandler _diagram.Repaint, AddressOf OnDiagramRepaint
                _diagram = value
                If _diagram IsNot Nothing Then AddHandler _diagram.Repaint, AddressOf OnDiagramRepaint
                CancelGesture()
                OnDiagramRepaint(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Behavior As Behavior
            Get
                Return _behavior
            End Get
            Set(value As Behavior)
                _behavior = value
                CancelGesture()
            End Set
        End Property

        ''' <summary>Percent; at 100 the document shows at its size at 96 dpi.</summary>
        Friend Property ZoomFactor As Single
            Get
                Return _zoomFactor
            End Get
            Set(value As Single)
                _zoomFactor = Math.Max(10, Math.Min(1000, value))
                OnDiagramRepaint(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property DelKeyAction As DelKeyAction = DelKeyAction.DeleteSelectedItems
        ''' <summary>Kept for the designer; text is edited in the caller's dialogs here.</summary>
        Public Property AllowInplaceEdit As Boolean
        ''' <summary>Kept for the designer: see the enumerations.</summary>
        Public Property ControlHandlesStyle As HandlesStyle
        ''' <summary>
        ''' These four properties are only stored, and no code in this view reads them. So the
        ''' middle button does nothing here, and the right button always selects and clicks before
        ''' the menu opens. A hosted control also takes its own mouse input, whatever the properties
        ''' hold. In MindFusion, by contrast, they choose what the middle and right buttons do, what
        ''' a press on a hosted control does, and where a modification may start.
        ''' </summary>
        Public Property ControlMouseAction As ControlMouseAction
        Public Property MiddleButtonActions As MouseButtonActions
        Public Property RightButtonActions As MouseButtonActions
        Public Property ModificationStart As ModificationStart

        Public Sub ZoomIn()
            ZoomFactor = _zoomFactor * 1.25F
        End Sub

        Public Sub ZoomOut()
            ZoomFactor = _zoomFactor / 1.25F
        End Sub

        ''' <summary>Screen pixels per document unit.</summary>
        Private ReadOnly Property PixelScale As Single
            Get
                Return If(_diagram Is Nothing, 1, _diagram.PixelsPerUnit) * _zoomFactor / 100
            End Get
        End Property

        Public Function ClientToDoc(point As Point) As PointF
            Return New PointF((point.X - AutoScrollPosition.X) / PixelScale, (point.Y - AutoScrollPosition.Y) / PixelScale)
        End Function

        Public Function DocToClient(point As PointF) As Point
            Return New Point(CInt(point.X * PixelScale + AutoScrollPosition.X), CInt(point.Y * PixelScale + AutoScrollPosition.Y))
        End Function

        ''' <summary>Sets the scrolled size, places hosted controls over their nodes, repaints.</summary>
        Private Sub OnDiagramRepaint(sender As Object, e As EventArgs)
            Dim wanted As New List(Of Control)
            If _diagram IsNot Nothing Then
                Dim extent As RectangleF = _diagram.GetExtent()
                Dim scrolled As New Size(CInt(Math.Ceiling(extent.Right * PixelScale)), CInt(Math.Ceiling(extent.Bottom * PixelScale)))
                If AutoScrollMinSize <> scrolled Then AutoScrollMinSize = scrolled
                For Each node As ControlNode In _diagram.Nodes.OfType(Of ControlNode)().Where(Function(n) n.Control IsNot Nothing)
                    Dim topLeft As Point = DocToClient(node.Bounds.Location)
                    Dim bottomRight As Point = DocToClient(New PointF(node.Bounds.Right, node.Bounds.Bottom))
                    Dim r As Rectangle = Rectangle.FromLTRB(topLeft.X + ControlInset, topLeft.Y + ControlInset,
                                                            bottomRight.X - ControlInset, bottomRight.Y - ControlInset)
                    If node.Control.Parent IsNot Me Then Controls.Add(node.Control)
                    If node.Control.Bounds <> r Then node.Control.Bounds = r
                    node.Control.Visible = node.Visible
                    wanted.Add(node.Control)
                Next
            End If
            For Each control As Control In _hosted.Except(wanted).ToList()
                Controls.Remove(control)
            Next
            _hosted = wanted
            Invalidate()
        End Sub

        Protected Overrides Sub OnScroll(se As ScrollEventArgs)
            MyBase.OnScroll(se)
            OnDiagramRepaint(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)
            If _diagram Is Nothing Then MyBase.OnPaintBackground(e)
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            If _diagram IsNot Nothing Then
                Dim g As Graphics = e.Graphics
                Dim s As Single = PixelScale
                Dim state As GraphicsState = g.Save()
                g.TranslateTransform(AutoScrollPosition.X, AutoScrollPosition.Y)
                g.ScaleTransform(s, s)
                DiagramPainter.Paint(g, _diagram, s, New RectangleF(ClientToDoc(Point.Empty), New SizeF(ClientSize.Width / s, ClientSize.Height / s)))
                ' The node, link or frame being drawn.
                If _dragging AndAlso _gesture >= Gesture.DrawNode Then
                    Using pen As New Pen(Color.FromArgb(40, 80, 200), 1 / s) With {.DashStyle = DashStyle.Dash}
                        If _gesture = Gesture.DrawLink Then
                            Dim b As RectangleF = DirectCast(_pressItem, DiagramNode).Bounds
                            g.DrawLine(pen, New PointF(b.X + b.Width / 2, b.Y + b.Height / 2), _currentDoc)
                        Else
                            Dim r As RectangleF = FrameOf(_pressDoc, _currentDoc)
                            g.DrawRectangle(pen, r.X, r.Y, r.Width, r.Height)
                        End If
                    End Using
                End If
                g.Restore(state)
            End If
            MyBase.OnPaint(e)
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            Focus()
            MyBase.OnMouseDown(e)
            If _diagram Is Nothing Then Return
            Dim point As PointF = ClientToDoc(e.Location)
            Dim item As DiagramItem = _diagram.GetItemAt(point, HitTolerance / PixelScale)
            If e.Button = MouseButtons.Right AndAlso item IsNot Nothing Then
                ' Before the base class opens the context menu.
                If Not _diagram.Selection.Contains(item) Then SelectOnly(item)
                _diagram.RaiseClicked(item, point)
            End If
            If e.Button <> MouseButtons.Left Then Return

            _pressed = True
            _dragging = False
            _pressPoint = e.Location
            _pressDoc = point
            _currentDoc = point
            _pressItem = item
            _gesture = ChooseGesture(point, item)
            _startBounds.Clear()
            For Each node As DiagramNode In _diagram.Selection.Nodes
                If _gesture = Gesture.MoveNodes AndAlso node.HandleEnabled(AdjustmentHandles.Move) OrElse
                   _gesture = Gesture.ResizeNode AndAlso node Is _pressItem Then _startBounds(node) = node.Bounds
            Next
        End Sub

        ''' <summary>What dragging from <paramref name="point"/> does; selects the item pressed on.</summary>
        Private Function ChooseGesture(point As PointF, item As DiagramItem) As Gesture
            Dim editing As Boolean = _behavior <> Behavior.DoNothing
            Dim handleNode As DiagramNode = Nothing
            If editing Then _handle = FindHandle(point, handleNode)
            If editing AndAlso _handle <> AdjustmentHandles.None Then
                _pressItem = handleNode
                Return Gesture.ResizeNode
            End If
            If item IsNot Nothing AndAlso Not _diagram.Selection.Contains(item) Then
                If (ModifierKeys And (Keys.Shift Or Keys.Control)) <> Keys.None Then _diagram.Selection.AddItem(item) Else SelectOnly(item)
            End If
            If Not editing OrElse TypeOf item Is DiagramLink Then Return Gesture.None
            Dim node As DiagramNode = TryCast(item, DiagramNode)
            If node Is Nothing Then Return If(_behavior = Behavior.Modify, Gesture.SelectFrame, Gesture.DrawNode)
            If DrawsLinks AndAlso Not OnFrame(node, point) Then Return Gesture.DrawLink
            Return If(node.HandleEnabled(AdjustmentHandles.Move), Gesture.MoveNodes, Gesture.None)
        End Function

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If _diagram Is Nothing Then Return
            If Not _pressed OrElse e.Button <> MouseButtons.Left Then
                UpdateCursor(ClientToDoc(e.Location))
                Return
            End If
            If Not _dragging AndAlso Math.Abs(e.X - _pressPoint.X) < DragThreshold AndAlso Math.Abs(e.Y - _pressPoint.Y) < DragThreshold Then Return
            _dragging = True
            _currentDoc = ClientToDoc(e.Location)
            Dim dx As Single = _currentDoc.X - _pressDoc.X, dy As Single = _currentDoc.Y - _pressDoc.Y
            For Each pair As KeyValuePair(Of DiagramNode, RectangleF) In _startBounds
                If _gesture = Gesture.MoveNodes Then pair.Key.Move(pair.Value.X + dx, pair.Value.Y + dy)
                If _gesture = Gesture.ResizeNode Then pair.Key.Bounds = ResizedBounds(pair.Value, dx, dy)
            Next
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            If _diagram Is Nothing OrElse e.Button <> MouseButtons.Left OrElse Not _pressed Then Return
            Dim point As PointF = ClientToDoc(e.Location)
            Dim gesture As Gesture = _gesture, dragging As Boolean = _dragging, pressItem As DiagramItem = _pressItem
            Dim frame As RectangleF = FrameOf(_pressDoc, point)
            Dim modifiers As Boolean = (ModifierKeys And (Keys.Shift Or Keys.Control)) <> Keys.None
            CancelGesture()
            If Not dragging Then
                If pressItem Is Nothing Then
                    _diagram.Selection.Clear()
                Else
                    If Not modifiers Then SelectOnly(pressItem)
                    _diagram.RaiseClicked(pressItem, point)
                End If
            ElseIf gesture = Gesture.DrawNode AndAlso Math.Min(frame.Width, frame.Height) * PixelScale >= MinimumNodePixels Then
                Dim node As DiagramNode
                If _behavior = Behavior.DrawControls Then
                    node = New ControlNode(_diagram) With {.Control = New Button(), .Bounds = frame}
                    _diagram.Nodes.Add(node)
                Else
                    node = _diagram.Factory.CreateShapeNode(frame.X, frame.Y, frame.Width, frame.Height)
                End If
                _diagram.RaiseNodeCreated(node, point)
                If _diagram.SelectAfterCreate Then SelectOnly(node)
            ElseIf gesture = Gesture.DrawLink Then
                Dim target As DiagramNode = DirectCast(_diagram.GetItemAt(point, 0, True), DiagramNode)
                If target IsNot Nothing AndAlso target IsNot pressItem Then
                    Dim link As DiagramLink = _diagram.Factory.CreateDiagramLink(DirectCast(pressItem, DiagramNode), target)
                    If _diagram.SelectAfterCreate Then SelectOnly(link)
                End If
            ElseIf gesture = Gesture.SelectFrame Then
                If Not modifiers Then _diagram.Selection.Clear()
                For Each node As DiagramNode In _diagram.Nodes.Where(Function(n) n.Visible AndAlso frame.Contains(n.Bounds)).ToList()
                    _diagram.Selection.AddItem(node)
                Next
            End If
        End Sub

        Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
            MyBase.OnMouseDoubleClick(e)
            CancelGesture()
            If _diagram Is Nothing OrElse e.Button <> MouseButtons.Left Then Return
            Dim point As PointF = ClientToDoc(e.Location)
            Dim node As DiagramNode = DirectCast(_diagram.GetItemAt(point, 0, True), DiagramNode)
            If node IsNot Nothing Then _diagram.RaiseNodeDoubleClicked(node, point)
        End Sub

        Protected Overrides Sub OnLostFocus(e As EventArgs)
            MyBase.OnLostFocus(e)
            CancelGesture()
        End Sub

        ''' <summary>Callers change text formats and pens in place: show that when the mouse comes back.</summary>
        Protected Overrides Sub OnMouseEnter(e As EventArgs)
            MyBase.OnMouseEnter(e)
            Invalidate()
        End Sub

        Private Sub CancelGesture()
            If _dragging Then Invalidate()
            _pressed = False
            _dragging = False
            _gesture = Gesture.None
            _pressItem = Nothing
            _startBounds.Clear()
        End Sub

        Private ReadOnly Property DrawsLinks As Boolean
            Get
                Return _behavior = Behavior.FlowChart OrElse _behavior = Behavior.LinkShapes
            End Get
        End Property

        Private Sub UpdateCursor(point As PointF)
            Dim wanted As Cursor = Cursors.Default
            Dim node As DiagramNode = Nothing
            Dim handle As AdjustmentHandles = If(_behavior = Behavior.DoNothing, AdjustmentHandles.None, FindHandle(point, node))
            If handle <> AdjustmentHandles.None Then
                Dim horizontal As Boolean = (handle And (DiagramNode.LeftHandles Or DiagramNode.RightHandles)) <> 0
                Dim vertical As Boolean = (handle And (DiagramNode.TopHandles Or DiagramNode.BottomHandles)) <> 0
                Dim falling As Boolean = handle = AdjustmentHandles.ResizeTopLeft OrElse handle = AdjustmentHandles.ResizeBottomRight
                wanted = If(horizontal AndAlso vertical, If(falling, Cursors.SizeNWSE, Cursors.SizeNESW), If(horizontal, Cursors.SizeWE, Cursors.SizeNS))
            ElseIf _behavior <> Behavior.DoNothing Then
                node = DirectCast(_diagram.GetItemAt(point, 0, True), DiagramNode)
                If node IsNot Nothing Then wanted = If(DrawsLinks AndAlso Not OnFrame(node, point), Cursors.Hand, Cursors.SizeAll)
            End If
            If Cursor IsNot wanted Then Cursor = wanted
        End Sub

        ''' <summary>The enabled resize handle of a selected node at <paramref name="point"/>, or None.</summary>
        Private Function FindHandle(point As PointF, ByRef node As DiagramNode) As AdjustmentHandles
            Dim reach As Single = (DiagramPainter.HandlePixels / 2 + 1) / PixelScale
            For Each candidate As DiagramNode In _diagram.Selection.Nodes.Where(Function(n) n.Visible).Reverse()
                For Each handle As AdjustmentHandles In DiagramNode.ResizeHandles.Where(AddressOf candidate.HandleEnabled)
                    Dim p As PointF = candidate.GetHandlePoint(handle)
                    If Math.Abs(point.X - p.X) <= reach AndAlso Math.Abs(point.Y - p.Y) <= reach Then
                        node = candidate
                        Return handle
                    End If
                Next
            Next
            Return AdjustmentHandles.None
        End Function

        Private Function OnFrame(node As DiagramNode, point As PointF) As Boolean
            Dim inner As RectangleF = RectangleF.Inflate(node.Bounds, -FrameBand / PixelScale, -FrameBand / PixelScale)
            Return inner.Width <= 0 OrElse inner.Height <= 0 OrElse Not inner.Contains(point)
        End Function

        ''' <summary>The bounds with the edges of the pressed handle moved by (dx, dy).</summary>
        Private Function ResizedBounds(r As RectangleF, dx As Single, dy As Single) As RectangleF
            Dim minimum As Single = MinimumNodePixels / PixelScale
            Dim left As Single = r.Left, top As Single = r.Top, right As Single = r.Right, bottom As Single = r.Bottom
            If (_handle And DiagramNode.LeftHandles) <> 0 Then left = Math.Min(left + dx, right - minimum)
            If (_handle And DiagramNode.RightHandles) <> 0 Then right = Math.Max(right + dx, left + minimum)
            If (_handle And DiagramNode.TopHandles) <> 0 Then top = Math.Min(top + dy, bottom - minimum)
            If (_handle And DiagramNode.BottomHandles) <> 0 Then bottom = Math.Max(bottom + dy, top + minimum)
            Return RectangleF.FromLTRB(left, top, right, bottom)
        End Function

        Private Shared Function FrameOf(a As PointF, b As PointF) As RectangleF
            Return RectangleF.FromLTRB(Math.Min(a.X, b.X), Math.Min(a.Y, b.Y), Math.Max(a.X, b.X), Math.Max(a.Y, b.Y))
        End Function

        Private Sub SelectOnly(item As DiagramItem)
            Dim selection As Selection = _diagram.Selection
            If selection.Nodes.Count + selection.Links.Count = 1 AndAlso selection.Contains(item) Then Return
            selection.Clear()
            selection.AddItem(item)
        End Sub

        Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
            Dim key As Keys = keyData And Keys.KeyCode
            Return key = Keys.Left OrElse key = Keys.Right OrElse key = Keys.Up OrElse key = Keys.Down OrElse MyBase.IsInputKey(keyData)
        End Function

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.Handled OrElse _diagram Is Nothing OrElse e.KeyCode <> Keys.Delete OrElse
               DelKeyAction <> DelKeyAction.DeleteSelectedItems OrElse _behavior = Behavior.DoNothing Then Return
            For Each link As DiagramLink In _diagram.Selection.Links.ToList()
                _diagram.Links.Remove(link)
            Next
            For Each node As DiagramNode In _diagram.Selection.Nodes.ToList()
                _diagram.Nodes.Remove(node)
            Next
            e.Handled = True
        End Sub

        ''' <summary>
        ''' Puts the selected nodes, with the links between them if <paramref name="copyLinks"/>, on
        ''' the clipboard as XML text; <paramref name="persist"/> keeps it there after the program ends.
        ''' </summary>
        Public Function CopyToClipboard(copyLinks As Boolean, persist As Boolean) As Boolean
            If _diagram Is Nothing OrElse _diagram.Selection.Nodes.Count = 0 Then Return False
            Dim items As List(Of DiagramItem) = _diagram.Items.Where(
                Function(item) If(TypeOf item Is DiagramNode, _diagram.Selection.Contains(item), copyLinks)).ToList()
            Try
                Clipboard.SetDataObject(DiagramXml.Write(_diagram, items).ToString(), persist)
                Return True
            Catch ex As Runtime.InteropServices.ExternalException
                Return False
            End Try
        End Function

        ''' <summary>Adds the items on the clipboard moved by the offset (document units) and selects them.</summary>
        Public Function PasteFromClipboard(offsetX As Single, offsetY As Single) As Boolean
            Dim root As XElement
            Try
                root = DiagramXml.CheckRoot(XElement.Parse(Clipboard.GetText()))
            Catch ex As Exception
                Return False ' no items of a diagram on the clipboard
            End Try
            If _diagram Is Nothing Then Return False
            Dim items As List(Of DiagramItem) = DiagramXml.Read(_diagram, root, offsetX, offsetY)
            _diagram.Selection.Clear()
            items.ForEach(AddressOf _diagram.Selection.AddItem)
            Return items.Count > 0
        End Function

        ' Drags: the base class raises DragEnter, DragOver and DragDrop for the caller first; a shape
        ' from a ShapeListBox is then accepted and placed here.

        Protected Overrides Sub OnDragEnter(e As DragEventArgs)
            MyBase.OnDragEnter(e)
            If DraggedShape(e.Data) IsNot Nothing Then e.Effect = DragDropEffects.Copy
        End Sub

        Protected Overrides Sub OnDragOver(e As DragEventArgs)
            MyBase.OnDragOver(e)
            If DraggedShape(e.Data) IsNot Nothing Then e.Effect = DragDropEffects.Copy
        End Sub

        Protected Overrides Sub OnDragDrop(e As DragEventArgs)
            MyBase.OnDragDrop(e)
            Dim shape As Shape = DraggedShape(e.Data)
            If shape Is Nothing OrElse _diagram Is Nothing OrElse _behavior = Behavior.DoNothing Then Return
            Dim center As PointF = ClientToDoc(PointToClient(New Point(e.X, e.Y)))
            Dim size As SizeF = _diagram.DefaultNodeSize
            Dim node As ShapeNode = _diagram.Factory.CreateShapeNode(center.X - size.Width / 2, center.Y - size.Height / 2, size.Width, size.Height)
            node.Shape = shape
            _diagram.RaiseNodeCreated(node, center)
            If _diagram.SelectAfterCreate Then SelectOnly(node)
        End Sub

        ''' <summary>The shape in the drag data, else the one a ShapeListBox of this program drags.</summary>
        Private Shared Function DraggedShape(data As IDataObject) As Shape
            Dim shape As Shape = Nothing
            Try
                If data IsNot Nothing AndAlso data.GetDataPresent(ShapeListBox.DataFormat) Then shape = TryCast(data.GetData(ShapeListBox.DataFormat), Shape)
            Catch ex As Exception
                ' A platform that cannot hand the object over.
            End Try
            Return If(shape, ShapeListBox.DraggedShape)
        End Function

    End Class

End Namespace
