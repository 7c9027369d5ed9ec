' Stand-in for MindFusion.Diagramming, written from the DiagramControl's calls: the XML of diagram
' files, of items on the clipboard and of shape libraries, in a format of this stand-in's own.
'
'   <Diagram unit="Millimeter">                           items bottom first
'     <ShapeNode id="0" x y width height transparent handles visible hyperLink textColor
'                shadowX shadowY shadowColor rotateText>    colours as AARRGGBB
'       <Text>..</Text>  <Brush color /> (color2 and angle for a gradient)
'       <Pen width><Brush color /></Pen>  <Font family size style unit />
'       <TextFormat alignment lineAlignment />  <Shape ..> as in a library </Shape>
'       <Image align="TopCenter">PNG as base64</Image>
'     </ShapeNode>
'     <ContainerNode ..><Caption>..</Caption></ContainerNode>
'     <ControlNode ..><Control type="System.Windows.Forms.Button">its text</Control></ControlNode>
'     <DiagramLink origin="0" destination="1" head base style segments textStyle ..>
'       <HeadPen ..> and the rest as for nodes </DiagramLink>
'   </Diagram>
'
'   <ShapeLibrary>
'     <Shape id="Server" name="Server" fillMode="Winding">   coordinates 0..100 across the node
'       <Outline><Line x1 y1 x2 y2 /> ..</Outline>  <Decorations>..</Decorations>  <TextArea>..</TextArea>
'     </Shape>
'   </ShapeLibrary>

Namespace MindFusion.Diagramming

    ''' <summary>Shapes read from an XML file (see the top of FileFormat.vb).</summary>
    Public Class ShapeLibrary

        Private _shapes As Shape() = {}

        Public ReadOnly Property Shapes As Shape()
            Get
                Return _shapes
            End Get
        End Property

        Public Sub LoadFromXml(fileName As String)
            _shapes = DiagramXml.Load(fileName).Elements("Shape").Select(AddressOf DiagramXml.ReadShape).ToArray()
        End Sub

    End Class

    Friend NotInheritable Class DiagramXml

        Private Sub New()
        End Sub

        ''' <summary>Read through a FileStream, so that Mono's IOMAP also maps a path with backslashes.</summary>
        Friend Shared Function Load(fileName As String) As XElement
            Using stream As IO.Stream = IO.File.OpenRead(fileName)
                Return XElement.Load(stream)
            End Using
        End Function

        Friend Shared Function CheckRoot(root As XElement) As XElement
            If root.Name.LocalName <> "Diagram" Then Throw New FormatException("Not a diagram of this library.")
            Return root
        End Function

        ''' <summary>The items in the given order; links whose two nodes are not among them are left out.</summary>
        Friend Shared Function Write(diagram As Diagram, items As IEnumerable(Of DiagramItem)) As XElement
            Dim ids As New Dictionary(Of DiagramNode, Integer)
            For Each node As DiagramNode In items.OfType(Of DiagramNode)()
                ids(node) = ids.Count
            Next
            Dim root As New XElement("Diagram", New XAttribute("unit", diagram.MeasureUnit))
            For Each item As DiagramItem In items
                Dim link As DiagramLink = TryCast(item, DiagramLink)
                If link Is Nothing Then
                    root.Add(WriteNode(DirectCast(item, DiagramNode), ids(DirectCast(item, DiagramNode))))
                ElseIf ids.ContainsKey(link.Origin) AndAlso ids.ContainsKey(link.Destination) Then
                    root.Add(WriteItem(New XElement("DiagramLink",
                        New XAttribute("origin", ids(link.Origin)), New XAttribute("destination", ids(link.Destination)),
                        New XAttribute("head", link.HeadShape), New XAttribute("base", link.BaseShape),
                        New XAttribute("style", link.Style), New XAttribute("segments", link.SegmentCount),
                        New XAttribute("textStyle", link.TextStyle), WritePen("HeadPen", link.HeadPen)), link))
                End If
            Next
            Return root
        End Function

        Private Shared Function WriteNode(node As DiagramNode, id As Integer) As XElement
            Dim b As RectangleF = node.Bounds
            Dim e As New XElement(node.GetType().Name, New XAttribute("id", id),
                New XAttribute("x", b.X), New XAttribute("y", b.Y), New XAttribute("width", b.Width), New XAttribute("height", b.Height),
                New XAttribute("transparent", node.Transparent), New XAttribute("handles", CInt(node.EnabledHandles)),
                New XElement("TextFormat", New XAttribute("alignment", node.TextFormat.Alignment),
                                           New XAttribute("lineAlignment", node.TextFormat.LineAlignment)))
            If TypeOf node Is ShapeNode Then
                Dim shapeNode As ShapeNode = DirectCast(node, ShapeNode)
                e.Add(New XAttribute("rotateText", shapeNode.RotateText), WriteShape(shapeNode.Shape))
                If shapeNode.Image IsNot Nothing Then
                    Using stream As New IO.MemoryStream()
                        shapeNode.Image.Save(stream, Imaging.ImageFormat.Png)
                        e.Add(New XElement("Image", New XAttribute("align", shapeNode.ImageAlign), Convert.ToBase64String(stream.ToArray())))
                    End Using
                End If
            ElseIf TypeOf node Is ContainerNode Then
                e.Add(New XElement("Caption", DirectCast(node, ContainerNode).Caption))
            Else
                Dim control As Control = DirectCast(node, ControlNode).Control
                If control IsNot Nothing Then e.Add(New XElement("Control", New XAttribute("type", control.GetType().FullName), control.Text))
            End If
            Return WriteItem(e, node)
        End Function

        ''' <summary>Adds what nodes and links share.</summary>
        Private Shared Function WriteItem(e As XElement, item As DiagramItem) As XElement
            e.Add(New XAttribute("visible", item.Visible), New XAttribute("hyperLink", item.HyperLink),
                  New XAttribute("textColor", item.TextColor.ToArgb().ToString("X8")),
                  New XAttribute("shadowX", item.ShadowOffsetX), New XAttribute("shadowY", item.ShadowOffsetY),
                  New XAttribute("shadowColor", item.ShadowColor.ToArgb().ToString("X8")),
                  New XElement("Text", item.Text), WriteBrush("Brush", item.Brush), WritePen("Pen", item.Pen))
            If item.Font IsNot Nothing Then
                e.Add(New XElement("Font", New XAttribute("family", item.Font.FontFamily.Name), New XAttribute("size", item.Font.Size),
                                   New XAttribute("style", item.Font.Style), New XAttribute("unit", item.Font.Unit)))
            End If
            Return e
        End Function

        Private Shared Function WriteBrush(name As String, brush As MindFusion.Drawing.Brush) As XElement
            If brush Is Nothing Then Return Nothing
            Dim e As New XElement(name, New XAttribute("color", brush.MainColor.ToArgb().ToString("X8")))
            Dim gradient As MindFusion.Drawing.LinearGradientBrush = TryCast(brush, MindFusion.Drawing.LinearGradientBrush)
            If gradient IsNot Nothing Then
                e.Add(New XAttribute("color2", gradient.LinearColors(1).ToArgb().ToString("X8")), New XAttribute("angle", gradient.Angle))
            End If
            Return e
        End Function

        Private Shared Function WritePen(name As String, pen As MindFusion.Drawing.Pen) As XElement
            If pen Is Nothing Then Return Nothing
            Return New XElement(name, New XAttribute("width", pen.Width), WriteBrush("Brush", pen.Brush))
        End Function

        Friend Shared Function WriteShape(shape As Shape) As XElement
            Dim lines As Func(Of String, ElementTemplate(), XElement) =
                Function(name, templates) New XElement(name, templates.Select(Function(t) New XElement("Line",
                    New XAttribute("x1", t.StartPoint.X), New XAttribute("y1", t.StartPoint.Y),
                    New XAttribute("x2", t.EndPoint.X), New XAttribute("y2", t.EndPoint.Y))))
            Return New XElement("Shape", New XAttribute("id", If(shape.Id, "")), New XAttribute("name", If(shape.DisplayName, "")),
                New XAttribute("fillMode", shape.FillMode), lines("Outline", shape.Outline), lines("Decorations", shape.Decorations),
                If(shape.TextArea Is Nothing, Nothing, lines("TextArea", shape.TextArea)))
        End Function

        ''' <summary>Adds the items of <paramref name="root"/> above those of the diagram, moved by (dx, dy), and returns them.</summary>
        Friend Shared Function Read(diagram As Diagram, root As XElement, dx As Single, dy As Single) As List(Of DiagramItem)
            Dim elements As XElement() = root.Elements().ToArray()
            Dim items(elements.Length - 1) As DiagramItem
            Dim nodes As New Dictionary(Of String, DiagramNode)
            ' Nodes first, so that each link finds its nodes in the diagram.
            For i As Integer = 0 To elements.Length - 1
                Dim node As DiagramNode = ReadNode(diagram, elements(i), dx, dy)
                If node Is Nothing Then Continue For
                diagram.Nodes.Add(node)
                nodes(CStr(elements(i).Attribute("id"))) = node
                items(i) = node
            Next
            For i As Integer = 0 To elements.Length - 1
                Dim e As XElement = elements(i)
                Dim origin As DiagramNode = Nothing, destination As DiagramNode = Nothing
                If e.Name.LocalName <> "DiagramLink" OrElse Not nodes.TryGetValue(CStr(e.Attribute("origin")), origin) OrElse
                   Not nodes.TryGetValue(CStr(e.Attribute("destination")), destination) Then Continue For
                Dim link As DiagramLink = diagram.Factory.CreateDiagramLink(origin, destination)
                link.HeadShape = GetEnum(e, "head", ArrowHead.Arrow)
                link.BaseShape = GetEnum(e, "base", ArrowHead.None)
                link.Style = GetEnum(e, "style", LinkStyle.Polyline)
                link.SegmentCount = CShort(GetSingle(e, "segments", 1))
                link.TextStyle = GetEnum(e, "textStyle", LinkTextStyle.Center)
                link.HeadPen = If(ReadPen(e.Element("HeadPen")), link.HeadPen)
                items(i) = ReadItem(e, link)
            Next
            ' Then into the file's z-order.
            Dim result As List(Of DiagramItem) = items.Where(Function(item) item IsNot Nothing).ToList()
            result.ForEach(Sub(item) diagram.ChangeZOrder(item, True))
            Return result
        End Function

        Private Shared Function ReadNode(diagram As Diagram, e As XElement, dx As Single, dy As Single) As DiagramNode
            Dim node As DiagramNode
            Select Case e.Name.LocalName
                Case "ShapeNode"
                    Dim shapeNode As New ShapeNode(diagram) With {.RotateText = GetBoolean(e, "rotateText", False)}
                    If e.Element("Shape") IsNot Nothing Then shapeNode.Shape = ReadShape(e.Element("Shape"))
                    Dim image As XElement = e.Element("Image")
                    If image IsNot Nothing Then
                        Using stream As New IO.MemoryStream(Convert.FromBase64String(image.Value)), picture As Image = System.Drawing.Image.FromStream(stream)
                            shapeNode.Image = New Bitmap(picture) ' a copy: GDI+ needs the stream as long as the image read from it
                        End Using
                        shapeNode.ImageAlign = GetEnum(image, "align", MindFusion.Drawing.ImageAlign.Fit)
                    End If
                    node = shapeNode
                Case "ContainerNode"
                    node = New ContainerNode() With {.Caption = CStr(e.Element("Caption"))}
                Case "ControlNode"
                    Dim c As XElement = e.Element("Control")
                    Dim type As Type = If(c Is Nothing, Nothing, GetType(Control).Assembly.GetType(CStr(c.Attribute("type"))))
                    Dim control As Control = If(type IsNot Nothing AndAlso GetType(Control).IsAssignableFrom(type),
                                                DirectCast(Activator.CreateInstance(type), Control), New Button())
                    control.Text = If(c?.Value, "")
                    node = New ControlNode(diagram) With {.Control = control}
                Case Else
                    Return Nothing
            End Select
            node.Bounds = New RectangleF(GetSingle(e, "x", 0) + dx, GetSingle(e, "y", 0) + dy, GetSingle(e, "width", 20), GetSingle(e, "height", 20))
            node.Transparent = GetBoolean(e, "transparent", False)
            node.EnabledHandles = CType(CInt(GetSingle(e, "handles", AdjustmentHandles.All)), AdjustmentHandles)
            Dim format As XElement = e.Element("TextFormat")
            If format IsNot Nothing Then
                node.TextFormat.Alignment = GetEnum(format, "alignment", StringAlignment.Center)
                node.TextFormat.LineAlignment = GetEnum(format, "lineAlignment", StringAlignment.Center)
            End If
            Return DirectCast(ReadItem(e, node), DiagramNode)
        End Function

        Private Shared Function ReadItem(e As XElement, item As DiagramItem) As DiagramItem
            item.Visible = GetBoolean(e, "visible", True)
            item.HyperLink = If(CStr(e.Attribute("hyperLink")), "")
            item.TextColor = GetColor(e, "textColor", Color.Black)
            item.ShadowOffsetX = GetSingle(e, "shadowX", 0)
            item.ShadowOffsetY = GetSingle(e, "shadowY", 0)
            item.ShadowColor = GetColor(e, "shadowColor", Color.Transparent)
            item.Text = CStr(e.Element("Text"))
            item.Brush = If(ReadBrush(e.Element("Brush")), item.Brush)
            item.Pen = If(ReadPen(e.Element("Pen")), item.Pen)
            Dim font As XElement = e.Element("Font")
            If font IsNot Nothing Then
                item.Font = New Font(CStr(font.Attribute("family")), GetSingle(font, "size", 8.25F),
                                     GetEnum(font, "style", FontStyle.Regular), GetEnum(font, "unit", GraphicsUnit.Point))
            End If
            Return item
        End Function

        Private Shared Function ReadBrush(e As XElement) As MindFusion.Drawing.Brush
            If e Is Nothing Then Return Nothing
            Dim color As Color = GetColor(e, "color", Color.White)
            If e.Attribute("color2") Is Nothing Then Return New MindFusion.Drawing.SolidBrush(color)
            Return New MindFusion.Drawing.LinearGradientBrush(color, GetColor(e, "color2", color), GetSingle(e, "angle", 0))
        End Function

        Private Shared Function ReadPen(e As XElement) As MindFusion.Drawing.Pen
            If e Is Nothing Then Return Nothing
            Return New MindFusion.Drawing.Pen(If(ReadBrush(e.Element("Brush")), New MindFusion.Drawing.SolidBrush(Color.Black)), GetSingle(e, "width", 0))
        End Function

        Friend Shared Function ReadShape(e As XElement) As Shape
            Dim lines As Func(Of XElement, ElementTemplate()) =
                Function(list) If(list Is Nothing, Nothing, list.Elements("Line").Select(Function(l) CType(New LineTemplate(
                    GetSingle(l, "x1", 0), GetSingle(l, "y1", 0), GetSingle(l, "x2", 0), GetSingle(l, "y2", 0)), ElementTemplate)).ToArray())
            Return New Shape(lines(e.Element("Outline")), lines(e.Element("Decorations")), lines(e.Element("TextArea")),
                             GetEnum(e, "fillMode", FillMode.Winding), If(CStr(e.Attribute("id")), "")) With {.DisplayName = CStr(e.Attribute("name"))}
        End Function

        Private Shared Function GetSingle(e As XElement, name As String, defaultValue As Single) As Single
            Dim a As XAttribute = e.Attribute(name)
            Return If(a Is Nothing, defaultValue, Xml.XmlConvert.ToSingle(a.Value))
        End Function

        Private Shared Function GetBoolean(e As XElement, name As String, defaultValue As Boolean) As Boolean
            Dim a As XAttribute = e.Attribute(name)
            Return If(a Is Nothing, defaultValue, Xml.XmlConvert.ToBoolean(a.Value))
        End Function

        Private Shared Function GetColor(e As XElement, name As String, defaultValue As Color) As Color
            Dim a As XAttribute = e.Attribute(name)
            Return If(a Is Nothing, defaultValue, Color.FromArgb(Integer.Parse(a.Value, Globalization.NumberStyles.HexNumber)))
        End Function

        Private Shared Function GetEnum(Of T As Structure)(e As XElement, name As String, defaultValue As T) As T
            Dim result As T = Nothing
            Return If(e.Attribute(name) IsNot Nothing AndAlso [Enum].TryParse(e.Attribute(name).Value, result), result, defaultValue)
        End Function

    End Class

End Namespace
