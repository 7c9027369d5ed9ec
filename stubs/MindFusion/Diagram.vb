' Stand-in for MindFusion.Diagramming, written from the DiagramControl's calls: the diagram with
' its items in z-order, its selection, settings and events, and the images and files made of it.

Namespace MindFusion.Diagramming

    ''' <summary>
    ''' A list of items that tells its owner of each one added or removed. An item is in it at most
    ''' once; adding one again, or one the owner does not accept, does nothing.
    ''' </summary>
    Public Class ItemCollection(Of T As DiagramItem)
        Inherits System.Collections.ObjectModel.Collection(Of T)

        Private ReadOnly _accept As Func(Of T, Boolean)
        Private ReadOnly _added, _removed As Action(Of T)

        Friend Sub New(accept As Func(Of T, Boolean), added As Action(Of T), removed As Action(Of T))
            _accept = accept
            _added = added
            _removed = removed
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As T)
            If item Is Nothing OrElse Contains(item) OrElse Not _accept(item) Then Return
            MyBase.InsertItem(index, item)
            _added(item)
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            Dim item As T = Me(index)
            MyBase.RemoveItem(index)
            _removed(item)
        End Sub

        Protected Overrides Sub ClearItems()
            Do While Count > 0
                RemoveItem(Count - 1)
            Loop
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As T)
            RemoveItem(index)
            InsertItem(Math.Min(index, Count), item)
        End Sub

    End Class

    ''' <summary>
    ''' The selected items. Adding raises the diagram's NodeSelected or LinkSelected, removing
    ''' NodeDeselected or LinkDeselected.
    ''' </summary>
    Public Class Selection

        Friend Sub New(diagram As Diagram)
            Nodes = New ItemCollection(Of DiagramNode)(Function(n) n.IsInDiagram AndAlso n.Owner Is diagram,
                Sub(n) diagram.OnSelectionChanged(n, True), Sub(n) diagram.OnSelectionChanged(n, False))
            Links = New ItemCollection(Of DiagramLink)(Function(l) l.IsInDiagram AndAlso l.Owner Is diagram,
                Sub(l) diagram.OnSelectionChanged(l, True), Sub(l) diagram.OnSelectionChanged(l, False))
        End Sub

        Public ReadOnly Property Nodes As ItemCollection(Of DiagramNode)

        Public ReadOnly Property Links As ItemCollection(Of DiagramLink)

        Public Sub Clear()
            Links.Clear()
            Nodes.Clear()
        End Sub

        ''' <summary>Selects a node or link as well.</summary>
        Public Sub AddItem(item As DiagramItem)
            If TypeOf item Is DiagramNode Then Nodes.Add(DirectCast(item, DiagramNode))
            If TypeOf item Is DiagramLink Then Links.Add(DirectCast(item, DiagramLink))
        End Sub

        Friend Function Contains(item As DiagramItem) As Boolean
            Return Nodes.Contains(TryCast(item, DiagramNode)) OrElse Links.Contains(TryCast(item, DiagramLink))
        End Function

        Friend Sub Remove(item As DiagramItem)
            Nodes.Remove(TryCast(item, DiagramNode))
            Links.Remove(TryCast(item, DiagramLink))
        End Sub

    End Class

    ''' <summary>Makes items with the diagram's defaults and adds them to it.</summary>
    Public Class Factory

        Private ReadOnly _diagram As Diagram

        Friend Sub New(diagram As Diagram)
            _diagram = diagram
        End Sub

        Public Function CreateShapeNode(x As Single, y As Single, width As Single, height As Single) As ShapeNode
            Dim node As New ShapeNode(_diagram) With {.Bounds = New RectangleF(x, y, width, height)}
            _diagram.Nodes.Add(node)
            Return node
        End Function

        Public Function CreateDiagramLink(origin As DiagramNode, destination As DiagramNode) As DiagramLink
            Dim link As New DiagramLink(_diagram, origin, destination)
            _diagram.Links.Add(link)
            Return link
        End Function

    End Class

    ''' <summary>Kept for the designer; links are not routed around nodes here.</summary>
    Public Class RoutingOptions
        Public Property GridSize As Single = 4
        Public Property NodeVicinitySize As Single = 16
    End Class

    ''' <summary>
    ''' Nodes and links in z-order, the selection, the look of new items, pictures and files.
    ''' Lengths are in MeasureUnit. Dirty turns True when items are added, removed, moved or changed,
    ''' on loading, clearing and a new background image.
    ''' </summary>
    Public Class Diagram
        Inherits System.ComponentModel.Component

        Private ReadOnly _items As New List(Of DiagramItem)
        Private _backgroundImage As Image

        Public Event NodeClicked As EventHandler(Of NodeEventArgs)
        Public Event NodeDoubleClicked As EventHandler(Of NodeEventArgs)
        ''' <summary>For a node drawn or dropped in a view.</summary>
        Public Event NodeCreated As EventHandler(Of NodeEventArgs)
        Public Event NodeSelected As EventHandler(Of NodeEventArgs)
        Public Event NodeDeselected As EventHandler(Of NodeEventArgs)
        Public Event LinkClicked As EventHandler(Of LinkEventArgs)
        Public Event LinkSelected As EventHandler(Of LinkEventArgs)
        Public Event LinkDeselected As EventHandler(Of LinkEventArgs)
        ''' <summary>Something drawn changed.</summary>
        Friend Event Repaint As EventHandler

        Public Sub New()
            Nodes = New ItemCollection(Of DiagramNode)(Function(n) Not n.IsInDiagram, AddressOf OnItemAdded, AddressOf OnNodeRemoved)
            Links = New ItemCollection(Of DiagramLink)(
                Function(l) Not l.IsInDiagram AndAlso l.Owner Is Me AndAlso Nodes.Contains(l.Origin) AndAlso Nodes.Contains(l.Destination),
                AddressOf OnItemAdded, AddressOf OnItemRemoved)
            Selection = New Selection(Me)
            Factory = New Factory(Me)
        End Sub

        Public ReadOnly Property Nodes As ItemCollection(Of DiagramNode)
        Public ReadOnly Property Links As ItemCollection(Of DiagramLink)
        Public ReadOnly Property Selection As Selection
        Public ReadOnly Property Factory As Factory
        Public ReadOnly Property RoutingOptions As New RoutingOptions()

        Public Property Dirty As Boolean

        ''' <summary>Drawn at its pixel size (96 dpi) from the document's origin.</summary>
        Public Property BackgroundImage As Image
            Get
                Return _backgroundImage
            End Get
            Set(value As Image)
                _backgroundImage = value
                OnItemChanged()
            End Set
        End Property

        Public Property BackBrush As MindFusion.Drawing.Brush = New MindFusion.Drawing.SolidBrush(Color.White)
        ''' <summary>The unit of all lengths.</summary>
        Public Property MeasureUnit As GraphicsUnit = GraphicsUnit.Millimeter
        ''' <summary>The font of new items.</summary>
        Public Property Font As Font = Control.DefaultFont
        ''' <summary>The shadow of new items.</summary>
        Public Property ShadowOffsetX As Single = 1
        Public Property ShadowOffsetY As Single = 1
        ''' <summary>The figures at links' ends: their length in document units.</summary>
        Public Property LinkHeadShapeSize As Single = 4
        Public Property LinkBaseShapeSize As Single = 4
        ''' <summary>The head shape, style and segment count of new links.</summary>
        Public Property LinkHeadShape As ArrowHead = ArrowHead.Arrow
        Public Property LinkStyle As LinkStyle = LinkStyle.Polyline
        Public Property LinkSegments As Short = 1
        ''' <summary>Whether an item drawn in a view is selected.</summary>
        Public Property SelectAfterCreate As Boolean = True
        ''' <summary>Kept for the designer: no grid, no figures between links' ends here.</summary>
        Public Property GridSizeX As Single = 4
        Public Property GridSizeY As Single = 4
        Public Property LinkIntermediateShapeSize As Single = 4

        ''' <summary>All nodes and links, bottom first.</summary>
        Friend ReadOnly Property Items As IList(Of DiagramItem)
            Get
                Return _items
            End Get
        End Property

        ''' <summary>Pixels (at 96 dpi) per document unit.</summary>
        Friend ReadOnly Property PixelsPerUnit As Single
            Get
                Select Case MeasureUnit
                    Case GraphicsUnit.Millimeter : Return 96 / 25.4F
                    Case GraphicsUnit.Inch : Return 96
                    Case GraphicsUnit.Point : Return 96 / 72.0F
                    Case GraphicsUnit.Document : Return 96 / 300.0F
                    Case Else : Return 1
                End Select
            End Get
        End Property

        ''' <summary>100 by 80 pixels: the size of a node placed without being drawn.</summary>
        Friend ReadOnly Property DefaultNodeSize As SizeF
            Get
                Return New SizeF(100 / PixelsPerUnit, 80 / PixelsPerUnit)
            End Get
        End Property

        ''' <summary>Removes all nodes and links; the background stays.</summary>
        Public Sub ClearAll()
            Selection.Clear()
            Links.Clear()
            Nodes.Clear()
            OnItemChanged()
        End Sub

        ''' <summary>The document from its origin to the background's or the farthest node's far corner (at least 210 by 297 without a background).</summary>
        Friend Function GetExtent() As RectangleF
            Dim size As SizeF = If(_backgroundImage Is Nothing, New SizeF(210, 297),
                New SizeF(_backgroundImage.Width / PixelsPerUnit, _backgroundImage.Height / PixelsPerUnit))
            For Each node As DiagramNode In Nodes
                size = New SizeF(Math.Max(size.Width, node.Bounds.Right), Math.Max(size.Height, node.Bounds.Bottom))
            Next
            Return New RectangleF(PointF.Empty, size)
        End Function

        ''' <summary>The topmost visible item at <paramref name="point"/> (nodes only if asked), or Nothing.</summary>
        Friend Function GetItemAt(point As PointF, tolerance As Single, Optional nodesOnly As Boolean = False) As DiagramItem
            Return _items.LastOrDefault(Function(i) i.Visible AndAlso (TypeOf i Is DiagramNode OrElse Not nodesOnly) AndAlso i.HitTest(point, tolerance))
        End Function

        Friend Sub ChangeZOrder(item As DiagramItem, toTop As Boolean)
            _items.Remove(item)
            _items.Insert(If(toTop, _items.Count, 0), item)
            OnItemChanged()
        End Sub

        Private Sub OnItemAdded(item As DiagramItem)
            item.Owner = Me
            item.IsInDiagram = True
            _items.Add(item)
            OnItemChanged()
        End Sub

        ''' <summary>A node goes with its links.</summary>
        Private Sub OnNodeRemoved(node As DiagramNode)
            For Each link As DiagramLink In Links.Where(Function(l) l.Origin Is node OrElse l.Destination Is node).ToList()
                Links.Remove(link)
            Next
            OnItemRemoved(node)
        End Sub

        Private Sub OnItemRemoved(item As DiagramItem)
            Selection.Remove(item)
            item.IsInDiagram = False
            _items.Remove(item)
            OnItemChanged()
        End Sub

        Friend Sub OnItemChanged(Optional dirties As Boolean = True)
            Dirty = Dirty OrElse dirties
            RaiseEvent Repaint(Me, EventArgs.Empty)
        End Sub

        Friend Sub OnSelectionChanged(item As DiagramItem, selected As Boolean)
            Dim node As DiagramNode = TryCast(item, DiagramNode)
            If node IsNot Nothing AndAlso selected Then RaiseEvent NodeSelected(Me, New NodeEventArgs(node, PointF.Empty))
            If node IsNot Nothing AndAlso Not selected Then RaiseEvent NodeDeselected(Me, New NodeEventArgs(node, PointF.Empty))
            Dim link As DiagramLink = TryCast(item, DiagramLink)
            If link IsNot Nothing AndAlso selected Then RaiseEvent LinkSelected(Me, New LinkEventArgs(link, PointF.Empty))
            If link IsNot Nothing AndAlso Not selected Then RaiseEvent LinkDeselected(Me, New LinkEventArgs(link, PointF.Empty))
            RaiseEvent Repaint(Me, EventArgs.Empty)
        End Sub

        ''' <summary>Raises NodeClicked or LinkClicked.</summary>
        Friend Sub RaiseClicked(item As DiagramItem, mousePosition As PointF)
            If TypeOf item Is DiagramNode Then RaiseEvent NodeClicked(Me, New NodeEventArgs(DirectCast(item, DiagramNode), mousePosition))
            If TypeOf item Is DiagramLink Then RaiseEvent LinkClicked(Me, New LinkEventArgs(DirectCast(item, DiagramLink), mousePosition))
        End Sub

        Friend Sub RaiseNodeDoubleClicked(node As DiagramNode, mousePosition As PointF)
            RaiseEvent NodeDoubleClicked(Me, New NodeEventArgs(node, mousePosition))
        End Sub

        Friend Sub RaiseNodeCreated(node As DiagramNode, mousePosition As PointF)
            RaiseEvent NodeCreated(Me, New NodeEventArgs(node, mousePosition))
        End Sub

        ''' <summary>The whole document from its origin at 96 dpi.</summary>
        Public Function CreateImage() As Bitmap
            Return CreateImage(GetExtent(), 100)
        End Function

        ''' <summary><paramref name="area"/> (document units) at 96 dpi and <paramref name="zoom"/> percent.</summary>
        Public Function CreateImage(area As RectangleF, zoom As Single) As Bitmap
            Dim scale As Single = PixelsPerUnit * zoom / 100
            Dim bitmap As New Bitmap(Math.Max(1, CInt(Math.Ceiling(area.Width * scale))), Math.Max(1, CInt(Math.Ceiling(area.Height * scale))))
            bitmap.SetResolution(96, 96)
            Using g As Graphics = Graphics.FromImage(bitmap)
                g.ScaleTransform(scale, scale)
                g.TranslateTransform(-area.X, -area.Y)
                DiagramPainter.Paint(g, Me, scale, area)
            End Using
            Return bitmap
        End Function

        ''' <summary>Writes the items as XML (see FileFormat.vb); tags are not written.</summary>
        Public Sub SaveToFile(fileName As String)
            DiagramXml.Write(Me, _items).Save(fileName)
        End Sub

        ''' <summary>Replaces the items by those of the file; the background stays.</summary>
        Public Sub LoadFromFile(fileName As String)
            Dim root As XElement = DiagramXml.CheckRoot(DiagramXml.Load(fileName))
            ClearAll()
            DiagramXml.Read(Me, root, 0, 0)
            OnItemChanged()
        End Sub

    End Class

End Namespace
