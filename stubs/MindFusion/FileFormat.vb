' Stand-in for MindFusion.Diagramming, written from the DiagramControl's calls: the XML of diagram
' files, of items on the clipboard and of shape libraries. The format is this stand-in's own:
'
'   <Diagram unit="Millimeter">                       items bottom first (z-order)
'     <ShapeNode id="0" x=".." y=".." width=".." height=".." transparent="false" handles="1023"
'                visible="true" hyperLink=".." textColor="FF000000" shadowX="1" shadowY="1"
'                shadowColor="5A000000" rotateText="false">
'       <Text>..</Text>
'       <Brush color="FFE1EBFA" />                    or color, color2 and angle for a gradient
'       <Pen width="0"><Brush color="FF000000" /></Pen>
'       <Font family="Arial" size="8.25" style="Bold" unit="Point" />
'       <TextFormat alignment="Center" lineAlignment="Center" />
'       <Shape id=".." name=".." fillMode="Winding"> (as in a shape library) </Shape>
'       <Image align="TopCenter">PNG as base64</Image>
'     </ShapeNode>
'     <ContainerNode ...><Caption>..</Caption></ContainerNode>
'     <ControlNode ...><Control type="System.Windows.Forms.Button">its text</Control></ControlNode>
'     <DiagramLink origin="0" destination="1" head="Arrow" base="None" style="Bezier" segments="1"
'                  textStyle="Center" ...><HeadPen ../> and the rest as for nodes </DiagramLink>
'   </Diagram>
'
'   <ShapeLibrary>
'     <Shape id="Server" name="Server" fillMode="Winding">
'       <Outline><Line x1="0" y1="0" x2="100" y2="0" /> ..</Outline>   filled and framed
'       <Decorations> lines drawn over the fill </Decorations>
'       <TextArea> lines around the text's rectangle (optional) </TextArea>
'     </Shape>
'   </ShapeLibrary>
'
' Coordinates of shapes run from 0 to 100 across the node. Tags are not written.

Namespace MindFusion.Diagramming

    ''' <summary>A set of shapes read from an XML file (see the top of FileFormat.vb).</summary>
    Public Class ShapeLibrary

        Private _shapes As Shape() = New Shape() {}

        Public ReadOnly Property Shapes() As Shape()
            Get
                Return _shapes
            End Get
        End Property

        Public Sub LoadFromXml(ByVal fileName As String)
            Dim root As XElement = XDocument.Load(ResolvePath(fileName)).Root
            _shapes = root.Elements("Shape").Select(AddressOf DiagramXml.ReadShape).ToArray()
        End Sub

        ''' <summary>
        ''' The path itself when the file is there; otherwise, for a path built with Windows
        ''' separators, the file of that name in the application's folder.
        ''' </summary>
        Private Shared Function ResolvePath(ByVal fileName As String) As String
            If IO.File.Exists(fileName) Then Return fileName
            Dim name As String = fileName.Substring(fileName.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1)
            Dim candidate As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, name)
            If IO.File.Exists(candidate) Then Return candidate
            Return fileName
        End Function

    End Class

    ''' <summary>Writes and reads diagram items and shapes as XML.</summary>
    Friend NotInheritable Class DiagramXml

        Private Const RootName As String = "Diagram"

        Private Sub New()
        End Sub

        Friend Shared Sub CheckRoot(ByVal root As XElement)
            If root Is Nothing OrElse root.Name.LocalName <> RootName Then
                Throw New FormatException("This is not a diagram written by this library.")
            End If
        End Sub

#Region "Writing"

        ''' <summary>The items in the given order; links whose two nodes are not among them are left out.</summary>
        Friend Shared Function Write(ByVal diagram As Diagram, ByVal items As IEnumerable(Of DiagramItem)) As XElement
            Dim list As List(Of DiagramItem) = items.ToList()
            Dim ids As New Dictionary(Of DiagramNode, Integer)
            For Each node As DiagramNode In list.OfType(Of DiagramNode)()
                ids(node) = ids.Count
            Next
            Dim root As New XElement(RootName, New XAttribute("unit", diagram.MeasureUnit))
            For Each item As DiagramItem In list
                If TypeOf item Is DiagramNode Then
                    root.Add(WriteNode(DirectCast(item, DiagramNode), ids))
                Else
                    Dim link As DiagramLink = DirectCast(item, DiagramLink)
                    If ids.ContainsKey(link.Origin) AndAlso ids.ContainsKey(link.Destination) Then root.Add(WriteLink(link, ids))
                End If
            Next
            Return root
        End Function

        Private Shared Function WriteNode(ByVal node As DiagramNode, ByVal ids As Dictionary(Of DiagramNode, Integer)) As XElement
            Dim b As RectangleF = node.Bounds
            Dim e As New XElement(node.GetType().Name,
                New XAttribute("id", ids(node)),
                New XAttribute("x", b.X), New XAttribute("y", b.Y),
                New XAttribute("width", b.Width), New XAttribute("height", b.Height),
                New XAttribute("transparent", node.Transparent),
                New XAttribute("handles", CInt(node.EnabledHandles)))
            WriteCommon(e, node)
            e.Add(New XElement("TextFormat",
                New XAttribute("alignment", node.TextFormat.Alignment),
                New XAttribute("lineAlignment", node.TextFormat.LineAlignment)))

            If TypeOf node Is ShapeNode Then
                Dim shapeNode As ShapeNode = DirectCast(node, ShapeNode)
                e.Add(New XAttribute("rotateText", shapeNode.RotateText))
                e.Add(WriteShape(shapeNode.Shape))
                If shapeNode.Image IsNot Nothing Then
                    e.Add(New XElement("Image", New XAttribute("align", shapeNode.ImageAlign), ImageToText(shapeNode.Image)))
                End If
            ElseIf TypeOf node Is ContainerNode Then
                e.Add(New XElement("Caption", DirectCast(node, ContainerNode).Caption))
            ElseIf TypeOf node Is ControlNode Then
                Dim control As Control = DirectCast(node, ControlNode).Control
                If control IsNot Nothing Then
                    e.Add(New XElement("Control", New XAttribute("type", control.GetType().FullName), control.Text))
                End If
            End If
            Return e
        End Function

        Private Shared Function WriteLink(ByVal link As DiagramLink, ByVal ids As Dictionary(Of DiagramNode, Integer)) As XElement
            Dim e As New XElement("DiagramLink",
                New XAttribute("origin", ids(link.Origin)), New XAttribute("destination", ids(link.Destination)),
                New XAttribute("head", link.HeadShape), New XAttribute("base", link.BaseShape),
                New XAttribute("style", link.Style), New XAttribute("segments", link.SegmentCount),
                New XAttribute("textStyle", link.TextStyle))
            WriteCommon(e, link)
            e.Add(WritePen("HeadPen", link.HeadPen))
            Return e
        End Function

        ''' <summary>What nodes and links share.</summary>
        Private Shared Sub WriteCommon(ByVal e As XElement, ByVal item As DiagramItem)
            e.Add(New XAttribute("visible", item.Visible),
                  New XAttribute("hyperLink", item.HyperLink),
                  New XAttribute("textColor", ColorToText(item.TextColor)),
                  New XAttribute("shadowX", item.ShadowOffsetX),
                  New XAttribute("shadowY", item.ShadowOffsetY),
                  New XAttribute("shadowColor", ColorToText(item.ShadowColor)))
            If item.Text <> "" Then e.Add(New XElement("Text", item.Text))
            e.Add(WriteBrush("Brush", item.Brush), WritePen("Pen", item.Pen))
            If item.Font IsNot Nothing Then
                Dim f As Font = item.Font
                e.Add(New XElement("Font",
                    New XAttribute("family", f.FontFamily.Name), New XAttribute("size", f.Size),
                    New XAttribute("style", f.Style), New XAttribute("unit", f.Unit)))
            End If
        End Sub

        Private Shared Function WriteBrush(ByVal name As String, ByVal brush As MindFusion.Drawing.Brush) As XElement
            If TypeOf brush Is MindFusion.Drawing.SolidBrush Then
                Return New XElement(name, New XAttribute("color", ColorToText(DirectCast(brush, MindFusion.Drawing.SolidBrush).Color)))
            End If
            If TypeOf brush Is MindFusion.Drawing.LinearGradientBrush Then
                Dim gradient As MindFusion.Drawing.LinearGradientBrush = DirectCast(brush, MindFusion.Drawing.LinearGradientBrush)
                Dim colors As Color() = gradient.LinearColors
                Return New XElement(name, New XAttribute("color", ColorToText(colors(0))),
                    New XAttribute("color2", ColorToText(colors(1))), New XAttribute("angle", gradient.Angle))
            End If
            Return Nothing
        End Function

        Private Shared Function WritePen(ByVal name As String, ByVal pen As MindFusion.Drawing.Pen) As XElement
            If pen Is Nothing Then Return Nothing
            Return New XElement(name, New XAttribute("width", pen.Width), WriteBrush("Brush", pen.Brush))
        End Function

        Friend Shared Function WriteShape(ByVal shape As Shape) As XElement
            Dim e As New XElement("Shape",
                New XAttribute("id", If(shape.Id, "")), New XAttribute("name", If(shape.DisplayName, "")),
                New XAttribute("fillMode", shape.FillMode),
                WriteTemplates("Outline", shape.Outline), WriteTemplates("Decorations", shape.Decorations))
            If shape.TextArea IsNot Nothing Then e.Add(WriteTemplates("TextArea", shape.TextArea))
            Return e
        End Function

        Private Shared Function WriteTemplates(ByVal name As String, ByVal templates As ElementTemplate()) As XElement
            Return New XElement(name, templates.Select(Function(t) New XElement("Line",
                New XAttribute("x1", t.StartPoint.X), New XAttribute("y1", t.StartPoint.Y),
                New XAttribute("x2", t.EndPoint.X), New XAttribute("y2", t.EndPoint.Y))))
        End Function

        Private Shared Function ColorToText(ByVal c As Color) As String
            Return c.ToArgb().ToString("X8")
        End Function

        Private Shared Function ImageToText(ByVal image As Image) As String
            Using stream As New IO.MemoryStream()
                image.Save(stream, Imaging.ImageFormat.Png)
                Return Convert.ToBase64String(stream.ToArray())
            End Using
        End Function

#End Region

#Region "Reading"

        ''' <summary>
        ''' Adds the items under <paramref name="root"/> to the diagram, above those it has, moved by
        ''' (dx, dy), and returns them.
        ''' </summary>
        Friend Shared Function Read(ByVal diagram As Diagram, ByVal root As XElement, ByVal dx As Single, ByVal dy As Single) As List(Of DiagramItem)
            Dim elements As List(Of XElement) = root.Elements().ToList()
            Dim items(elements.Count - 1) As DiagramItem
            Dim nodesById As New Dictionary(Of String, DiagramNode)
            ' Nodes first, so that a link can be added whatever its place in the z-order.
            For i As Integer = 0 To elements.Count - 1
                Dim node As DiagramNode = ReadNode(diagram, elements(i), dx, dy)
                If node Is Nothing Then Continue For
                diagram.Nodes.Add(node)
                nodesById(CStr(elements(i).Attribute("id"))) = node
                items(i) = node
            Next
            For i As Integer = 0 To elements.Count - 1
                If elements(i).Name.LocalName = "DiagramLink" Then items(i) = ReadLink(diagram, elements(i), nodesById)
            Next
            ' Then into the z-order of the file.
            Dim result As List(Of DiagramItem) = items.Where(Function(item) item IsNot Nothing).ToList()
            For Each item As DiagramItem In result
                diagram.ChangeZOrder(item, True)
            Next
            Return result
        End Function

        Private Shared Function ReadNode(ByVal diagram As Diagram, ByVal e As XElement, ByVal dx As Single, ByVal dy As Single) As DiagramNode
            Dim node As DiagramNode
            Select Case e.Name.LocalName
                Case "ShapeNode"
                    Dim shapeNode As New ShapeNode(diagram)
                    If e.Element("Shape") IsNot Nothing Then shapeNode.Shape = ReadShape(e.Element("Shape"))
                    Dim image As XElement = e.Element("Image")
                    If image IsNot Nothing Then
                        shapeNode.Image = TextToImage(image.Value)
                        shapeNode.ImageAlign = GetEnum(image, "align", MindFusion.Drawing.ImageAlign.Fit)
                    End If
                    shapeNode.RotateText = GetBoolean(e, "rotateText", False)
                    node = shapeNode
                Case "ContainerNode"
                    Dim container As New ContainerNode()
                    container.Caption = If(e.Element("Caption")?.Value, "")
                    node = container
                Case "ControlNode"
                    Dim controlNode As New ControlNode(diagram)
                    controlNode.Control = CreateControl(e.Element("Control"))
                    node = controlNode
                Case Else
                    Return Nothing
            End Select
            node.Bounds = New RectangleF(GetSingle(e, "x", 0) + dx, GetSingle(e, "y", 0) + dy,
                                         GetSingle(e, "width", 20), GetSingle(e, "height", 20))
            node.Transparent = GetBoolean(e, "transparent", False)
            node.EnabledHandles = CType(GetSingle(e, "handles", AdjustmentHandles.All), AdjustmentHandles)
            ReadCommon(diagram, e, node)
            Dim format As XElement = e.Element("TextFormat")
            If format IsNot Nothing Then
                node.TextFormat.Alignment = GetEnum(format, "alignment", StringAlignment.Center)
                node.TextFormat.LineAlignment = GetEnum(format, "lineAlignment", StringAlignment.Center)
            End If
            Return node
        End Function

        Private Shared Function ReadLink(ByVal diagram As Diagram, ByVal e As XElement, ByVal nodesById As Dictionary(Of String, DiagramNode)) As DiagramLink
            Dim origin As DiagramNode = Nothing
            Dim destination As DiagramNode = Nothing
            If Not nodesById.TryGetValue(CStr(e.Attribute("origin")), origin) OrElse
               Not nodesById.TryGetValue(CStr(e.Attribute("destination")), destination) Then Return Nothing
            Dim link As DiagramLink = diagram.Factory.CreateDiagramLink(origin, destination)
            link.HeadShape = GetEnum(e, "head", ArrowHead.Arrow)
            link.BaseShape = GetEnum(e, "base", ArrowHead.None)
            link.Style = GetEnum(e, "style", LinkStyle.Polyline)
            link.SegmentCount = CShort(GetSingle(e, "segments", 1))
            link.TextStyle = GetEnum(e, "textStyle", LinkTextStyle.Center)
            ReadCommon(diagram, e, link)
            Dim headPen As MindFusion.Drawing.Pen = ReadPen(e.Element("HeadPen"))
            If headPen IsNot Nothing Then link.HeadPen = headPen
            Return link
        End Function

        Private Shared Sub ReadCommon(ByVal diagram As Diagram, ByVal e As XElement, ByVal item As DiagramItem)
            item.Visible = GetBoolean(e, "visible", True)
            item.HyperLink = If(CStr(e.Attribute("hyperLink")), "")
            item.TextColor = GetColor(e, "textColor", Color.Black)
            item.ShadowOffsetX = GetSingle(e, "shadowX", 0)
            item.ShadowOffsetY = GetSingle(e, "shadowY", 0)
            item.ShadowColor = GetColor(e, "shadowColor", Color.Transparent)
            item.Text = If(e.Element("Text")?.Value, "")
            Dim brush As MindFusion.Drawing.Brush = ReadBrush(e.Element("Brush"))
            If brush IsNot Nothing Then item.Brush = brush
            Dim pen As MindFusion.Drawing.Pen = ReadPen(e.Element("Pen"))
            If pen IsNot Nothing Then item.Pen = pen
            Dim font As XElement = e.Element("Font")
            If font IsNot Nothing Then
                item.Font = New Font(CStr(font.Attribute("family")), GetSingle(font, "size", 8.25F),
                    GetEnum(font, "style", FontStyle.Regular), GetEnum(font, "unit", GraphicsUnit.Point))
            End If
        End Sub

        Private Shared Function ReadBrush(ByVal e As XElement) As MindFusion.Drawing.Brush
            If e Is Nothing Then Return Nothing
            Dim color As Color = GetColor(e, "color", Color.White)
            If e.Attribute("color2") Is Nothing Then Return New MindFusion.Drawing.SolidBrush(color)
            Return New MindFusion.Drawing.LinearGradientBrush(color, GetColor(e, "color2", color), GetSingle(e, "angle", 0))
        End Function

        Private Shared Function ReadPen(ByVal e As XElement) As MindFusion.Drawing.Pen
            If e Is Nothing Then Return Nothing
            Dim brush As MindFusion.Drawing.Brush = If(ReadBrush(e.Element("Brush")), New MindFusion.Drawing.SolidBrush(Color.Black))
            Return New MindFusion.Drawing.Pen(brush, GetSingle(e, "width", 0))
        End Function

        Friend Shared Function ReadShape(ByVal e As XElement) As Shape
            Dim textArea As XElement = e.Element("TextArea")
            Dim shape As New Shape(ReadTemplates(e.Element("Outline")), ReadTemplates(e.Element("Decorations")),
                If(textArea Is Nothing, Nothing, ReadTemplates(textArea)),
                GetEnum(e, "fillMode", System.Drawing.Drawing2D.FillMode.Winding), If(CStr(e.Attribute("id")), ""))
            shape.DisplayName = CStr(e.Attribute("name"))
            Return shape
        End Function

        Private Shared Function ReadTemplates(ByVal e As XElement) As ElementTemplate()
            If e Is Nothing Then Return New ElementTemplate() {}
            Return e.Elements("Line").Select(Function(line) CType(New LineTemplate(
                GetSingle(line, "x1", 0), GetSingle(line, "y1", 0), GetSingle(line, "x2", 0), GetSingle(line, "y2", 0)),
                ElementTemplate)).ToArray()
        End Function

        ''' <summary>A new control of the written type (a Button when unknown), with its text.</summary>
        Private Shared Function CreateControl(ByVal e As XElement) As Control
            If e Is Nothing Then Return Nothing
            Dim type As Type = GetType(Control).Assembly.GetType(CStr(e.Attribute("type")))
            Dim control As Control
            If type IsNot Nothing AndAlso GetType(Control).IsAssignableFrom(type) Then
                control = DirectCast(Activator.CreateInstance(type), Control)
            Else
                control = New Button()
            End If
            control.Text = e.Value
            Return control
        End Function

        Private Shared Function TextToImage(ByVal text As String) As Image
            Using stream As New IO.MemoryStream(Convert.FromBase64String(text))
                Using image As Image = Image.FromStream(stream)
                    ' A copy, as GDI+ needs the stream for as long as an image read from it lives.
                    Return New Bitmap(image)
                End Using
            End Using
        End Function

        Private Shared Function GetSingle(ByVal e As XElement, ByVal name As String, ByVal defaultValue As Single) As Single
            Dim a As XAttribute = e.Attribute(name)
            If a Is Nothing Then Return defaultValue
            Return Xml.XmlConvert.ToSingle(a.Value)
        End Function

        Private Shared Function GetBoolean(ByVal e As XElement, ByVal name As String, ByVal defaultValue As Boolean) As Boolean
            Dim a As XAttribute = e.Attribute(name)
            If a Is Nothing Then Return defaultValue
            Return Xml.XmlConvert.ToBoolean(a.Value)
        End Function

        Private Shared Function GetColor(ByVal e As XElement, ByVal name As String, ByVal defaultValue As Color) As Color
            Dim a As XAttribute = e.Attribute(name)
            If a Is Nothing Then Return defaultValue
            Return Color.FromArgb(Integer.Parse(a.Value, Globalization.NumberStyles.HexNumber))
        End Function

        Private Shared Function GetEnum(Of T As Structure)(ByVal e As XElement, ByVal name As String, ByVal defaultValue As T) As T
            Dim a As XAttribute = e.Attribute(name)
            Dim result As T = Nothing
            If a IsNot Nothing AndAlso [Enum].TryParse(a.Value, result) Then Return result
            Return defaultValue
        End Function

#End Region

    End Class

End Namespace
