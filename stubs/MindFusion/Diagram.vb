' Stand-in for MindFusion.Diagramming, written from the DiagramControl's calls: the diagram with
' its items in z-order, its selection, settings and events, and the images and files made of it.

Namespace MindFusion.Diagramming

    ''' <summary>
    ''' A list of diagram items that tells its owner of each item added or removed. An item is in
    ''' it at most once; adding it again, or adding an item the owner does not accept, does nothing.
    ''' </summary>
    Public Class ItemCollection(Of T As DiagramItem)
        Inherits System.Collections.ObjectModel.Collection(Of T)

        Private ReadOnly _accept As Func(Of T, Boolean)
        Private ReadOnly _added As Action(Of T)
        Private ReadOnly _removed As Action(Of T)

        Friend Sub New(ByVal accept As Func(Of T, Boolean), ByVal added As Action(Of T), ByVal removed As Action(Of T))
            _accept = accept
            _added = added
            _removed = removed
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As T)
            If item Is Nothing OrElse Contains(item) OrElse Not _accept(item) Then Return
            MyBase.InsertItem(index, item)
            _added(item)
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            Dim item As T = Me(index)
            MyBase.RemoveItem(index)
            _removed(item)
        End Sub

        Protected Overrides Sub ClearItems()
            Do While Count > 0
                RemoveItem(Count - 1)
            Loop
        End Sub

        Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As T)
            RemoveItem(index)
            InsertItem(Math.Min(index, Count), item)
        End Sub

    End Class

    ''' <summary>
    ''' The selected nodes and links of a diagram. Adding raises NodeSelected or LinkSelected on the
    ''' diagram, removing NodeDeselected or LinkDeselected.
    ''' </summary>
    Public Class Selection

        Private ReadOnly _nodes As ItemCollection(Of DiagramNode)
        Private ReadOnly _links As ItemCollection(Of DiagramLink)

        Friend Sub New(ByVal diagram As Diagram)
            _nodes = New ItemCollection(Of DiagramNode)(
                Function(node) node.IsInDiagram AndAlso node.Owner Is diagram,
                Sub(node) diagram.OnSelectionChanged(node, True),
                Sub(node) diagram.OnSelectionChanged(node, False))
            _links = New ItemCollection(Of DiagramLink)(
                Function(link) link.IsInDiagram AndAlso link.Owner Is diagram,
                Sub(link) diagram.OnSelectionChanged(link, True),
                Sub(link) diagram.OnSelectionChanged(link, False))
        End Sub

        Public ReadOnly Property Nodes() As ItemCollection(Of DiagramNode)
            Get
                Return _nodes
            End Get
        End Property

        Public ReadOnly Property Links() As ItemCollection(Of DiagramLink)
            Get
                Return _links
            End Get
        End Property

        ''' <summary>Deselects everything.</summary>
        Public Sub Clear()
            _links.Clear()
            _nodes.Clear()
        End Sub

        ''' <summary>Selects a node or a link, keeping what is selected already.</summary>
        Public Sub AddItem(ByVal item As DiagramItem)
            If TypeOf item Is DiagramNode Then
                _nodes.Add(DirectCast(item, DiagramNode))
            ElseIf TypeOf item Is DiagramLink Then
                _links.Add(DirectCast(item, DiagramLink))
            End If
        End Sub

        Friend Function Contains(ByVal item As DiagramItem) As Boolean
            If TypeOf item Is DiagramNode Then Return _nodes.Contains(DirectCast(item, DiagramNode))
            If TypeOf item Is DiagramLink Then Return _links.Contains(DirectCast(item, DiagramLink))
            Return False
        End Function

        Friend Sub Remove(ByVal item As DiagramItem)
            If TypeOf item Is DiagramNode Then _nodes.Remove(DirectCast(item, DiagramNode))
            If TypeOf item Is DiagramLink Then _links.Remove(DirectCast(item, DiagramLink))
        End Sub

    End Class

    ''' <summary>Makes items with the diagram's defaults and adds them to it.</summary>
    Public Class Factory

        Private ReadOnly _diagram As Diagram

        Friend Sub New(ByVal diagram As Diagram)
            _diagram = diagram
        End Sub

        ''' <summary>A rectangular ShapeNode at (x, y) of the given size, in document units.</summary>
        Public Function CreateShapeNode(ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single) As ShapeNode
            Dim node As New ShapeNode(_diagram)
            node.Bounds = New RectangleF(x, y, width, height)
            _diagram.Nodes.Add(node)
            Return node
        End Function

        ''' <summary>A link from origin to destination with the diagram's head shape, style and segments.</summary>
        Public Function CreateDiagramLink(ByVal origin As DiagramNode, ByVal destination As DiagramNode) As DiagramLink
            Dim link As New DiagramLink(_diagram, origin, destination)
            _diagram.Links.Add(link)
            Return link
        End Function

    End Class

    ''' <summary>Kept for the designer; links here are not routed around nodes.</summary>
    Public Class RoutingOptions

        Private _gridSize As Single = 4
        Private _nodeVicinitySize As Single = 16

        Public Property GridSize() As Single
            Get
                Return _gridSize
            End Get
            Set(ByVal value As Single)
                _gridSize = value
            End Set
        End Property

        Public Property NodeVicinitySize() As Single
            Get
                Return _nodeVicinitySize
            End Get
            Set(ByVal value As Single)
                _nodeVicinitySize = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' A diagram: nodes and links in z-order, what is selected, how new items look, and its
    ''' pictures and files. Lengths are in MeasureUnit (millimetres unless set otherwise).
    ''' Dirty turns True when items are added, removed, moved or changed, on loading, on clearing
    ''' and on a new background image.
    ''' </summary>
    Public Class Diagram
        Inherits System.ComponentModel.Component

        ''' <summary>The smallest document drawn without a background image, in document units.</summary>
        Private Shared ReadOnly MinimumExtent As New SizeF(210, 297)

        Private ReadOnly _items As New List(Of DiagramItem)
        Private ReadOnly _nodes As ItemCollection(Of DiagramNode)
        Private ReadOnly _links As ItemCollection(Of DiagramLink)
        Private ReadOnly _selection As Selection
        Private ReadOnly _factory As Factory
        Private ReadOnly _routingOptions As New RoutingOptions()

        Private _dirty As Boolean
        Private _backgroundImage As Image
        Private _backBrush As MindFusion.Drawing.Brush = New MindFusion.Drawing.SolidBrush(Color.White)
        Private _font As Font = Control.DefaultFont
        Private _measureUnit As GraphicsUnit = GraphicsUnit.Millimeter
        Private _gridSizeX As Single = 4
        Private _gridSizeY As Single = 4
        Private _shadowOffsetX As Single = 1
        Private _shadowOffsetY As Single = 1
        Private _linkHeadShapeSize As Single = 4
        Private _linkBaseShapeSize As Single = 4
        Private _linkIntermediateShapeSize As Single = 4
        Private _linkHeadShape As ArrowHead = ArrowHead.Arrow
        Private _linkStyle As LinkStyle = LinkStyle.Polyline
        Private _linkSegments As Short = 1
        Private _selectAfterCreate As Boolean = True

        Public Event NodeClicked As EventHandler(Of NodeEventArgs)
        Public Event NodeDoubleClicked As EventHandler(Of NodeEventArgs)
        ''' <summary>Raised for a node drawn or dropped in a view, not for nodes made in code.</summary>
        Public Event NodeCreated As EventHandler(Of NodeEventArgs)
        Public Event NodeSelected As EventHandler(Of NodeEventArgs)
        Public Event NodeDeselected As EventHandler(Of NodeEventArgs)
        Public Event LinkClicked As EventHandler(Of LinkEventArgs)
        Public Event LinkSelected As EventHandler(Of LinkEventArgs)
        Public Event LinkDeselected As EventHandler(Of LinkEventArgs)

        ''' <summary>Something shown changed; views repaint.</summary>
        Friend Event Repaint As EventHandler

        Public Sub New()
            _nodes = New ItemCollection(Of DiagramNode)(AddressOf CanAddNode, AddressOf OnNodeAdded, AddressOf OnNodeRemoved)
            _links = New ItemCollection(Of DiagramLink)(AddressOf CanAddLink, AddressOf OnLinkAdded, AddressOf OnLinkRemoved)
            _selection = New Selection(Me)
            _factory = New Factory(Me)
        End Sub

#Region "Items"

        Public ReadOnly Property Nodes() As ItemCollection(Of DiagramNode)
            Get
                Return _nodes
            End Get
        End Property

        Public ReadOnly Property Links() As ItemCollection(Of DiagramLink)
            Get
                Return _links
            End Get
        End Property

        Public ReadOnly Property Selection() As Selection
            Get
                Return _selection
            End Get
        End Property

        Public ReadOnly Property Factory() As Factory
            Get
                Return _factory
            End Get
        End Property

        ''' <summary>All nodes and links, bottom first.</summary>
        Friend ReadOnly Property Items() As IList(Of DiagramItem)
            Get
                Return _items
            End Get
        End Property

        ''' <summary>Removes all nodes and links; the background stays.</summary>
        Public Sub ClearAll()
            _selection.Clear()
            _links.Clear()
            _nodes.Clear()
            MarkChanged()
        End Sub

        ''' <summary>The topmost visible item at <paramref name="point"/>, or Nothing.</summary>
        Friend Function GetItemAt(ByVal point As PointF, ByVal tolerance As Single) As DiagramItem
            For i As Integer = _items.Count - 1 To 0 Step -1
                Dim item As DiagramItem = _items(i)
                If item.Visible AndAlso item.HitTest(point, tolerance) Then Return item
            Next
            Return Nothing
        End Function

        ''' <summary>The topmost visible node at <paramref name="point"/>, or Nothing.</summary>
        Friend Function GetNodeAt(ByVal point As PointF) As DiagramNode
            For i As Integer = _items.Count - 1 To 0 Step -1
                Dim node As DiagramNode = TryCast(_items(i), DiagramNode)
                If node IsNot Nothing AndAlso node.Visible AndAlso node.HitTest(point, 0) Then Return node
            Next
            Return Nothing
        End Function

        Friend Sub ChangeZOrder(ByVal item As DiagramItem, ByVal toTop As Boolean)
            _items.Remove(item)
            If toTop Then _items.Add(item) Else _items.Insert(0, item)
            MarkChanged()
        End Sub

        Private Function CanAddNode(ByVal node As DiagramNode) As Boolean
            Return Not node.IsInDiagram
        End Function

        Private Function CanAddLink(ByVal link As DiagramLink) As Boolean
            Return Not link.IsInDiagram AndAlso link.Owner Is Me AndAlso
                _nodes.Contains(link.Origin) AndAlso _nodes.Contains(link.Destination)
        End Function

        Private Sub OnNodeAdded(ByVal node As DiagramNode)
            node.Owner = Me
            node.IsInDiagram = True
            _items.Add(node)
            MarkChanged()
        End Sub

        ''' <summary>A node goes with its links.</summary>
        Private Sub OnNodeRemoved(ByVal node As DiagramNode)
            For Each link As DiagramLink In _links.Where(Function(l) l.Origin Is node OrElse l.Destination Is node).ToList()
                _links.Remove(link)
            Next
            _selection.Remove(node)
            node.IsInDiagram = False
            _items.Remove(node)
            MarkChanged()
        End Sub

        Private Sub OnLinkAdded(ByVal link As DiagramLink)
            link.IsInDiagram = True
            _items.Add(link)
            MarkChanged()
        End Sub

        Private Sub OnLinkRemoved(ByVal link As DiagramLink)
            _selection.Remove(link)
            link.IsInDiagram = False
            _items.Remove(link)
            MarkChanged()
        End Sub

        Friend Sub OnItemChanged(ByVal item As DiagramItem)
            MarkChanged()
        End Sub

        Friend Sub OnSelectionChanged(ByVal item As DiagramItem, ByVal selected As Boolean)
            If TypeOf item Is DiagramNode Then
                Dim e As New NodeEventArgs(DirectCast(item, DiagramNode), PointF.Empty)
                If selected Then RaiseEvent NodeSelected(Me, e) Else RaiseEvent NodeDeselected(Me, e)
            Else
                Dim e As New LinkEventArgs(DirectCast(item, DiagramLink), PointF.Empty)
                If selected Then RaiseEvent LinkSelected(Me, e) Else RaiseEvent LinkDeselected(Me, e)
            End If
            RaiseEvent Repaint(Me, EventArgs.Empty)
        End Sub

        Private Sub MarkChanged()
            _dirty = True
            RaiseEvent Repaint(Me, EventArgs.Empty)
        End Sub

        Friend Sub RaiseNodeClicked(ByVal node As DiagramNode, ByVal mousePosition As PointF)
            RaiseEvent NodeClicked(Me, New NodeEventArgs(node, mousePosition))
        End Sub

        Friend Sub RaiseNodeDoubleClicked(ByVal node As DiagramNode, ByVal mousePosition As PointF)
            RaiseEvent NodeDoubleClicked(Me, New NodeEventArgs(node, mousePosition))
        End Sub

        Friend Sub RaiseNodeCreated(ByVal node As DiagramNode, ByVal mousePosition As PointF)
            RaiseEvent NodeCreated(Me, New NodeEventArgs(node, mousePosition))
        End Sub

        Friend Sub RaiseLinkClicked(ByVal link As DiagramLink, ByVal mousePosition As PointF)
            RaiseEvent LinkClicked(Me, New LinkEventArgs(link, mousePosition))
        End Sub

#End Region

#Region "Settings"

        ''' <summary>True once anything changed; the caller sets it back to False.</summary>
        Public Property Dirty() As Boolean
            Get
                Return _dirty
            End Get
            Set(ByVal value As Boolean)
                _dirty = value
            End Set
        End Property

        ''' <summary>Drawn at its pixel size (96 dpi) from the document's origin.</summary>
        Public Property BackgroundImage() As Image
            Get
                Return _backgroundImage
            End Get
            Set(ByVal value As Image)
                _backgroundImage = value
                MarkChanged()
            End Set
        End Property

        Public Property BackBrush() As MindFusion.Drawing.Brush
            Get
                Return _backBrush
            End Get
            Set(ByVal value As MindFusion.Drawing.Brush)
                _backBrush = value
                RaiseEvent Repaint(Me, EventArgs.Empty)
            End Set
        End Property

        ''' <summary>The font of new items.</summary>
        Public Property Font() As Font
            Get
                Return _font
            End Get
            Set(ByVal value As Font)
                _font = value
            End Set
        End Property

        ''' <summary>The unit of all lengths: millimetres unless set otherwise.</summary>
        Public Property MeasureUnit() As GraphicsUnit
            Get
                Return _measureUnit
            End Get
            Set(ByVal value As GraphicsUnit)
                _measureUnit = value
                RaiseEvent Repaint(Me, EventArgs.Empty)
            End Set
        End Property

        ''' <summary>Kept for the designer; nodes are not snapped to a grid here.</summary>
        Public Property GridSizeX() As Single
            Get
                Return _gridSizeX
            End Get
            Set(ByVal value As Single)
                _gridSizeX = value
            End Set
        End Property

        Public Property GridSizeY() As Single
            Get
                Return _gridSizeY
            End Get
            Set(ByVal value As Single)
                _gridSizeY = value
            End Set
        End Property

        ''' <summary>The shadow offset of new items.</summary>
        Public Property ShadowOffsetX() As Single
            Get
                Return _shadowOffsetX
            End Get
            Set(ByVal value As Single)
                _shadowOffsetX = value
            End Set
        End Property

        Public Property ShadowOffsetY() As Single
            Get
                Return _shadowOffsetY
            End Get
            Set(ByVal value As Single)
                _shadowOffsetY = value
            End Set
        End Property

        ''' <summary>Length of the figure at a link's destination end, in document units.</summary>
        Public Property LinkHeadShapeSize() As Single
            Get
                Return _linkHeadShapeSize
            End Get
            Set(ByVal value As Single)
                _linkHeadShapeSize = value
                RaiseEvent Repaint(Me, EventArgs.Empty)
            End Set
        End Property

        ''' <summary>Length of the figure at a link's origin end, in document units.</summary>
        Public Property LinkBaseShapeSize() As Single
            Get
                Return _linkBaseShapeSize
            End Get
            Set(ByVal value As Single)
                _linkBaseShapeSize = value
                RaiseEvent Repaint(Me, EventArgs.Empty)
            End Set
        End Property

        ''' <summary>Kept for the designer; links here have no figures between their ends.</summary>
        Public Property LinkIntermediateShapeSize() As Single
            Get
                Return _linkIntermediateShapeSize
            End Get
            Set(ByVal value As Single)
                _linkIntermediateShapeSize = value
            End Set
        End Property

        ''' <summary>The destination figure of new links.</summary>
        Public Property LinkHeadShape() As ArrowHead
            Get
                Return _linkHeadShape
            End Get
            Set(ByVal value As ArrowHead)
                _linkHeadShape = value
            End Set
        End Property

        ''' <summary>The style of new links.</summary>
        Public Property LinkStyle() As LinkStyle
            Get
                Return _linkStyle
            End Get
            Set(ByVal value As LinkStyle)
                _linkStyle = value
            End Set
        End Property

        ''' <summary>The segment count of new links.</summary>
        Public Property LinkSegments() As Short
            Get
                Return _linkSegments
            End Get
            Set(ByVal value As Short)
                _linkSegments = value
            End Set
        End Property

        ''' <summary>Whether a node or link drawn in a view is selected at once.</summary>
        Public Property SelectAfterCreate() As Boolean
            Get
                Return _selectAfterCreate
            End Get
            Set(ByVal value As Boolean)
                _selectAfterCreate = value
            End Set
        End Property

        Public ReadOnly Property RoutingOptions() As RoutingOptions
            Get
                Return _routingOptions
            End Get
        End Property

        ''' <summary>Pixels (at 96 dpi) per document unit.</summary>
        Friend ReadOnly Property PixelsPerUnit() As Single
            Get
                Select Case _measureUnit
                    Case GraphicsUnit.Millimeter
                        Return 96.0F / 25.4F
                    Case GraphicsUnit.Inch
                        Return 96.0F
                    Case GraphicsUnit.Point
                        Return 96.0F / 72.0F
                    Case GraphicsUnit.Document
                        Return 96.0F / 300.0F
                    Case Else
                        Return 1.0F
                End Select
            End Get
        End Property

        ''' <summary>The size of a node placed without one being drawn: 100 by 80 pixels.</summary>
        Friend ReadOnly Property DefaultNodeSize() As SizeF
            Get
                Return New SizeF(100 / PixelsPerUnit, 80 / PixelsPerUnit)
            End Get
        End Property

        ''' <summary>
        ''' The document from its origin to the farthest item or the background's far corner (or a
        ''' page of 210 by 297 units when there is no background).
        ''' </summary>
        Friend Function GetExtent() As RectangleF
            Dim right As Single
            Dim bottom As Single
            If _backgroundImage Is Nothing Then
                right = MinimumExtent.Width
                bottom = MinimumExtent.Height
            Else
                right = _backgroundImage.Width / PixelsPerUnit
                bottom = _backgroundImage.Height / PixelsPerUnit
            End If
            For Each node As DiagramNode In _nodes
                right = Math.Max(right, node.Bounds.Right)
                bottom = Math.Max(bottom, node.Bounds.Bottom)
            Next
            Return New RectangleF(0, 0, right, bottom)
        End Function

#End Region

#Region "Images and files"

        ''' <summary>A picture of the whole document from its origin, at 96 dpi and 100 %.</summary>
        Public Function CreateImage() As Bitmap
            Return CreateImage(GetExtent(), 100)
        End Function

        ''' <summary>A picture of <paramref name="area"/> (document units) at 96 dpi and <paramref name="zoom"/> percent.</summary>
        Public Function CreateImage(ByVal area As RectangleF, ByVal zoom As Single) As Bitmap
            Dim scale As Single = PixelsPerUnit * zoom / 100
            Dim width As Integer = Math.Max(1, CInt(Math.Ceiling(area.Width * scale)))
            Dim height As Integer = Math.Max(1, CInt(Math.Ceiling(area.Height * scale)))
            Dim bitmap As New Bitmap(width, height)
            bitmap.SetResolution(96, 96)
            Using g As Graphics = Graphics.FromImage(bitmap)
                g.ScaleTransform(scale, scale)
                g.TranslateTransform(-area.X, -area.Y)
                DiagramPainter.Paint(g, Me, scale, area)
            End Using
            Return bitmap
        End Function

        ''' <summary>Writes the nodes and links as XML (see FileFormat.vb). Tags are not written.</summary>
        Public Sub SaveToFile(ByVal fileName As String)
            DiagramXml.Write(Me, _items).Save(fileName)
        End Sub

        ''' <summary>Replaces the nodes and links by those in the file; the background stays.</summary>
        Public Sub LoadFromFile(ByVal fileName As String)
            Dim root As XElement = XDocument.Load(fileName).Root
            DiagramXml.CheckRoot(root)
            ClearAll()
            DiagramXml.Read(Me, root, 0, 0)
            MarkChanged()
        End Sub

#End Region

    End Class

End Namespace
