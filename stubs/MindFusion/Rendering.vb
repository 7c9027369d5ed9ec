' Stand-in for MindFusion.Diagramming, written from the DiagramControl's calls: how a diagram is
' drawn, the same in a DiagramView and in Diagram.CreateImage. Drawing happens in document units:
' the caller scales the Graphics so that one unit covers Scale pixels.

Namespace MindFusion.Diagramming

    ''' <summary>What drawing one item needs: the Graphics, the diagram and the scale.</summary>
    Friend NotInheritable Class RenderContext

        Friend ReadOnly Graphics As Graphics
        Friend ReadOnly Diagram As Diagram
        ''' <summary>Pixels per document unit, zoom included.</summary>
        Friend ReadOnly Scale As Single

        Friend Sub New(ByVal graphics As Graphics, ByVal diagram As Diagram, ByVal scale As Single)
            Me.Graphics = graphics
            Me.Diagram = diagram
            Me.Scale = scale
        End Sub

        ''' <summary>A length of <paramref name="count"/> screen pixels in document units.</summary>
        Friend Function Pixels(ByVal count As Single) As Single
            Return count / Scale
        End Function

        ''' <summary>
        ''' The font measured in document units, so that it comes out at its own size at 100 %
        ''' whatever the diagram's unit. A font in World units is taken as given in document units.
        ''' </summary>
        Friend Function CreateFont(ByVal font As Font) As Font
            Dim size As Single
            Select Case font.Unit
                Case GraphicsUnit.World
                    size = font.Size
                Case GraphicsUnit.Pixel, GraphicsUnit.Display
                    size = font.Size / Diagram.PixelsPerUnit
                Case Else
                    size = font.SizeInPoints * 96.0F / 72.0F / Diagram.PixelsPerUnit
            End Select
            Return New Font(font.FontFamily, Math.Max(size, 0.01F), font.Style, GraphicsUnit.World)
        End Function

        Friend Sub DrawText(ByVal text As String, ByVal font As Font, ByVal color As Color, ByVal bounds As RectangleF, ByVal format As StringFormat)
            If String.IsNullOrEmpty(text) OrElse font Is Nothing Then Return
            Using f As Font = CreateFont(font), brush As New System.Drawing.SolidBrush(color)
                Graphics.DrawString(text, f, brush, bounds, format)
            End Using
        End Sub

        ''' <summary>Fills a figure offset by the item's shadow offset, when it has a visible shadow.</summary>
        Friend Sub FillShadow(ByVal item As DiagramItem, ByVal path As GraphicsPath)
            If (item.ShadowOffsetX = 0 AndAlso item.ShadowOffsetY = 0) OrElse item.ShadowColor.A = 0 Then Return
            Dim state As GraphicsState = Graphics.Save()
            Graphics.TranslateTransform(item.ShadowOffsetX, item.ShadowOffsetY)
            Using brush As New System.Drawing.SolidBrush(item.ShadowColor)
                Graphics.FillPath(brush, path)
            End Using
            Graphics.Restore(state)
        End Sub

    End Class

    ''' <summary>Draws a whole diagram: background, items in z-order, selection marks.</summary>
    Friend NotInheritable Class DiagramPainter

        ''' <summary>Size of a selection handle in pixels.</summary>
        Friend Const HandlePixels As Single = 7

        Private Sub New()
        End Sub

        ''' <summary>Draws the part <paramref name="area"/> (document units) of the diagram.</summary>
        Friend Shared Sub Paint(ByVal g As Graphics, ByVal diagram As Diagram, ByVal scale As Single, ByVal area As RectangleF)
            g.SmoothingMode = SmoothingMode.AntiAlias
            g.TextRenderingHint = Text.TextRenderingHint.AntiAlias
            Dim context As New RenderContext(g, diagram, scale)

            If diagram.BackBrush IsNot Nothing Then
                Using brush As System.Drawing.Brush = diagram.BackBrush.CreateGdiBrush(area)
                    g.FillRectangle(brush, area)
                End Using
            End If
            Dim background As Image = diagram.BackgroundImage
            If background IsNot Nothing Then
                g.DrawImage(background, New RectangleF(0, 0, background.Width / diagram.PixelsPerUnit, background.Height / diagram.PixelsPerUnit))
            End If

            For Each item As DiagramItem In diagram.Items
                If item.Visible Then item.Draw(context)
            Next
            DrawSelection(context)
        End Sub

        Private Shared Sub DrawSelection(ByVal context As RenderContext)
            Dim g As Graphics = context.Graphics
            Dim size As Single = context.Pixels(HandlePixels)
            Dim markColor As Color = Color.FromArgb(40, 80, 200)
            Using framePen As New System.Drawing.Pen(markColor, context.Pixels(1)),
                  handlePen As New System.Drawing.Pen(markColor, context.Pixels(1)),
                  handleBrush As New System.Drawing.SolidBrush(Color.White),
                  hatch As New HatchBrush(HatchStyle.BackwardDiagonal, markColor, Color.Transparent)
                framePen.DashStyle = DashStyle.Dash
                Dim drawHandle As Action(Of PointF) =
                    Sub(p)
                        g.FillRectangle(handleBrush, p.X - size / 2, p.Y - size / 2, size, size)
                        g.DrawRectangle(handlePen, p.X - size / 2, p.Y - size / 2, size, size)
                    End Sub

                For Each node As DiagramNode In context.Diagram.Selection.Nodes
                    If Not node.Visible Then Continue For
                    Dim r As RectangleF = node.Bounds
                    If TypeOf node Is ControlNode Then
                        ' A hatched band around a node that hosts a control.
                        Dim band As Single = context.Pixels(5)
                        Using path As New GraphicsPath()
                            path.AddRectangle(RectangleF.Inflate(r, band, band))
                            path.AddRectangle(r)
                            g.FillPath(hatch, path)
                        End Using
                    Else
                        g.DrawRectangle(framePen, r.X, r.Y, r.Width, r.Height)
                    End If
                    For Each handle As AdjustmentHandles In DiagramNode.ResizeHandles
                        If node.HandleEnabled(handle) Then drawHandle(node.GetHandlePoint(handle))
                    Next
                Next
                For Each link As DiagramLink In context.Diagram.Selection.Links
                    For Each p As PointF In link.GetRoute()
                        drawHandle(p)
                    Next
                Next
            End Using
        End Sub

        ''' <summary>Where an image of the given size goes within <paramref name="bounds"/>.</summary>
        Friend Shared Function PlaceImage(ByVal size As SizeF, ByVal bounds As RectangleF, ByVal align As MindFusion.Drawing.ImageAlign) As RectangleF
            Select Case align
                Case MindFusion.Drawing.ImageAlign.Stretch
                    Return bounds
                Case MindFusion.Drawing.ImageAlign.Fit
                    Dim f As Single = Math.Min(bounds.Width / size.Width, bounds.Height / size.Height)
                    size = New SizeF(size.Width * f, size.Height * f)
            End Select
            Dim x As Single = bounds.X + (bounds.Width - size.Width) / 2
            Dim y As Single = bounds.Y + (bounds.Height - size.Height) / 2
            Select Case align
                Case MindFusion.Drawing.ImageAlign.TopLeft, MindFusion.Drawing.ImageAlign.MiddleLeft, MindFusion.Drawing.ImageAlign.BottomLeft
                    x = bounds.X
                Case MindFusion.Drawing.ImageAlign.TopRight, MindFusion.Drawing.ImageAlign.MiddleRight, MindFusion.Drawing.ImageAlign.BottomRight
                    x = bounds.Right - size.Width
            End Select
            Select Case align
                Case MindFusion.Drawing.ImageAlign.TopLeft, MindFusion.Drawing.ImageAlign.TopCenter, MindFusion.Drawing.ImageAlign.TopRight
                    y = bounds.Y
                Case MindFusion.Drawing.ImageAlign.BottomLeft, MindFusion.Drawing.ImageAlign.BottomCenter, MindFusion.Drawing.ImageAlign.BottomRight
                    y = bounds.Bottom - size.Height
            End Select
            Return New RectangleF(x, y, size.Width, size.Height)
        End Function

    End Class

    ''' <summary>
    ''' The figures at the ends of links. Each is given in a frame where the tip is at (0, 0), the
    ''' link comes in from negative a, b runs across, and one unit is the figure's size.
    ''' </summary>
    Friend NotInheritable Class ArrowHeads

        Private Sub New()
        End Sub

        Friend Shared Sub Draw(ByVal g As Graphics, ByVal kind As ArrowHead, ByVal tip As PointF, ByVal tail As PointF,
                               ByVal size As Single, ByVal pen As System.Drawing.Pen, ByVal fill As System.Drawing.Brush)
            Dim dx As Single = tip.X - tail.X
            Dim dy As Single = tip.Y - tail.Y
            Dim length As Single = CSng(Math.Sqrt(dx * dx + dy * dy))
            If kind = ArrowHead.None OrElse length = 0 Then Return
            Dim ux As Single = dx / length
            Dim uy As Single = dy / length
            Dim P As Func(Of Single, Single, PointF) =
                Function(a, b) New PointF(tip.X + (a * ux - b * uy) * size, tip.Y + (a * uy + b * ux) * size)
            Dim filled As Action(Of PointF()) =
                Sub(points)
                    g.FillPolygon(fill, points)
                    g.DrawPolygon(pen, points)
                End Sub
            Dim circle As Action(Of PointF, Single) =
                Sub(center, radius)
                    Dim r As Single = radius * size
                    g.FillEllipse(fill, center.X - r, center.Y - r, 2 * r, 2 * r)
                    g.DrawEllipse(pen, center.X - r, center.Y - r, 2 * r, 2 * r)
                End Sub

            Select Case kind
                Case ArrowHead.Arrow
                    g.DrawLines(pen, {P(-1, -0.45F), P(0, 0), P(-1, 0.45F)})
                Case ArrowHead.Triangle
                    filled({P(0, 0), P(-1, -0.45F), P(-1, 0.45F)})
                Case ArrowHead.PointerArrow
                    filled({P(0, 0), P(-1, -0.45F), P(-0.65F, 0), P(-1, 0.45F)})
                Case ArrowHead.BowArrow
                    g.DrawBezier(pen, P(-1, -0.5F), P(-0.7F, -0.15F), P(-0.35F, -0.02F), P(0, 0))
                    g.DrawBezier(pen, P(-1, 0.5F), P(-0.7F, 0.15F), P(-0.35F, 0.02F), P(0, 0))
                Case ArrowHead.DoubleArrow
                    filled({P(0, 0), P(-0.5F, -0.4F), P(-0.5F, 0.4F)})
                    filled({P(-0.5F, 0), P(-1, -0.4F), P(-1, 0.4F)})
                Case ArrowHead.Circle
                    circle(P(-0.4F, 0), 0.4F)
                Case ArrowHead.Pentagon
                    filled({P(0, 0), P(-0.4F, -0.45F), P(-1, -0.45F), P(-1, 0.45F), P(-0.4F, 0.45F)})
                Case ArrowHead.Tetragon
                    filled({P(0, -0.4F), P(-0.8F, -0.4F), P(-0.8F, 0.4F), P(0, 0.4F)})
                Case ArrowHead.Rhombus
                    filled({P(0, 0), P(-0.5F, -0.35F), P(-1, 0), P(-0.5F, 0.35F)})
                Case ArrowHead.Quill
                    filled({P(0, 0), P(-0.35F, -0.45F), P(-1, -0.45F), P(-0.65F, 0), P(-1, 0.45F), P(-0.35F, 0.45F)})
                Case ArrowHead.Reversed
                    g.DrawLines(pen, {P(0, -0.45F), P(-1, 0), P(0, 0.45F)})
                Case ArrowHead.RevTriangle
                    filled({P(-1, 0), P(0, -0.45F), P(0, 0.45F)})
                Case ArrowHead.RevWithCirc
                    g.DrawLines(pen, {P(0, -0.45F), P(-0.65F, 0), P(0, 0.45F)})
                    circle(P(-0.82F, 0), 0.17F)
                Case ArrowHead.RevWithLine
                    g.DrawLines(pen, {P(0, -0.45F), P(-0.65F, 0), P(0, 0.45F)})
                    g.DrawLine(pen, P(-0.85F, -0.45F), P(-0.85F, 0.45F))
                Case ArrowHead.Slash
                    g.DrawLine(pen, P(-0.7F, 0.45F), P(-0.3F, -0.45F))
                Case ArrowHead.BackSlash
                    g.DrawLine(pen, P(-0.7F, -0.45F), P(-0.3F, 0.45F))
            End Select
        End Sub

    End Class

#Region "Drawing of each kind of item"

    Partial Public Class ShapeNode

        Friend Overrides Sub Draw(ByVal context As RenderContext)
            Dim g As Graphics = context.Graphics
            Dim b As RectangleF = Bounds
            Using outline As GraphicsPath = Shape.CreateOutlinePath(b),
                  decorations As GraphicsPath = Shape.CreateDecorationPath(b),
                  pen As System.Drawing.Pen = Me.Pen.CreateGdiPen(context.Scale)
                If Not Transparent Then
                    context.FillShadow(Me, outline)
                    If Brush IsNot Nothing Then
                        Using fill As System.Drawing.Brush = Brush.CreateGdiBrush(b)
                            g.FillPath(fill, outline)
                        End Using
                    End If
                End If
                If Image IsNot Nothing AndAlso b.Width > 0 AndAlso b.Height > 0 Then
                    Dim natural As New SizeF(Image.Width / context.Diagram.PixelsPerUnit, Image.Height / context.Diagram.PixelsPerUnit)
                    Dim state As GraphicsState = g.Save()
                    g.SetClip(b, CombineMode.Intersect)
                    g.DrawImage(Image, DiagramPainter.PlaceImage(natural, b, ImageAlign))
                    g.Restore(state)
                End If
                If decorations.PointCount > 0 Then g.DrawPath(pen, decorations)
                If Not Transparent Then g.DrawPath(pen, outline)
            End Using
            context.DrawText(Text, Font, TextColor, Shape.GetTextBounds(b), TextFormat)
        End Sub

    End Class

    Partial Public Class ContainerNode

        Friend Overrides Sub Draw(ByVal context As RenderContext)
            Dim g As Graphics = context.Graphics
            Dim b As RectangleF = Bounds
            Dim captionHeight As Single
            Using f As Font = context.CreateFont(Font)
                captionHeight = Math.Min(b.Height, f.Size * 1.6F)
            End Using
            Using outline As New GraphicsPath(), pen As System.Drawing.Pen = Me.Pen.CreateGdiPen(context.Scale)
                outline.AddRectangle(b)
                If Not Transparent Then
                    context.FillShadow(Me, outline)
                    If Brush IsNot Nothing Then
                        Using fill As System.Drawing.Brush = Brush.CreateGdiBrush(b)
                            g.FillPath(fill, outline)
                        End Using
                    End If
                    g.DrawPath(pen, outline)
                End If
                g.DrawLine(pen, b.Left, b.Top + captionHeight, b.Right, b.Top + captionHeight)
            End Using
            context.DrawText(Caption, Font, TextColor, New RectangleF(b.X, b.Y, b.Width, captionHeight), TextFormat)
        End Sub

    End Class

    Partial Public Class ControlNode

        ''' <summary>In a view the hosted control covers this; pictures show a plain button face.</summary>
        Friend Overrides Sub Draw(ByVal context As RenderContext)
            Dim g As Graphics = context.Graphics
            Dim b As RectangleF = Bounds
            Using face As New System.Drawing.SolidBrush(SystemColors.Control), pen As System.Drawing.Pen = Me.Pen.CreateGdiPen(context.Scale)
                g.FillRectangle(face, b)
                g.DrawRectangle(pen, b.X, b.Y, b.Width, b.Height)
            End Using
            If Control IsNot Nothing Then context.DrawText(Control.Text, Font, TextColor, b, TextFormat)
        End Sub

    End Class

    Partial Public Class DiagramLink

        Friend Overrides Sub Draw(ByVal context As RenderContext)
            Dim g As Graphics = context.Graphics
            Dim route As PointF() = GetRoute()
            If route.Length < 2 Then Return

            If (ShadowOffsetX <> 0 OrElse ShadowOffsetY <> 0) AndAlso ShadowColor.A > 0 Then
                Dim state As GraphicsState = g.Save()
                g.TranslateTransform(ShadowOffsetX, ShadowOffsetY)
                Using shadow As System.Drawing.Pen = New MindFusion.Drawing.Pen(ShadowColor, Pen.Width).CreateGdiPen(context.Scale)
                    DrawRoute(g, shadow, route)
                End Using
                g.Restore(state)
            End If
            Using line As System.Drawing.Pen = Pen.CreateGdiPen(context.Scale)
                DrawRoute(g, line, route)
            End Using

            Using headPen As System.Drawing.Pen = Me.HeadPen.CreateGdiPen(context.Scale),
                  fill As System.Drawing.Brush = If(Brush, New MindFusion.Drawing.SolidBrush(Color.Black)).CreateGdiBrush(RectangleF.Empty)
                Dim last As Integer = route.Length - 1
                ArrowHeads.Draw(g, HeadShape, route(last), PreviousPoint(route, last, -1), context.Diagram.LinkHeadShapeSize, headPen, fill)
                ArrowHeads.Draw(g, BaseShape, route(0), PreviousPoint(route, 0, 1), context.Diagram.LinkBaseShapeSize, headPen, fill)
            End Using

            If Text <> "" Then DrawLinkText(context)
        End Sub

        Private Sub DrawRoute(ByVal g As Graphics, ByVal pen As System.Drawing.Pen, ByVal route As PointF())
            If Style = LinkStyle.Bezier AndAlso route.Length = 4 Then
                g.DrawBezier(pen, route(0), route(1), route(2), route(3))
            Else
                g.DrawLines(pen, route)
            End If
        End Sub

        ''' <summary>The nearest point of the route, from index going by step, that differs from route(index).</summary>
        Private Shared Function PreviousPoint(ByVal route As PointF(), ByVal index As Integer, ByVal stepBy As Integer) As PointF
            Dim i As Integer = index + stepBy
            Do While i >= 0 AndAlso i < route.Length
                If route(i) <> route(index) Then Return route(i)
                i += stepBy
            Loop
            Return route(index)
        End Function

        ''' <summary>The text above the middle of the link, level or turned along it.</summary>
        Private Sub DrawLinkText(ByVal context As RenderContext)
            Dim g As Graphics = context.Graphics
            Dim points As PointF() = GetPolyline()
            Dim total As Single = 0
            For i As Integer = 1 To points.Length - 1
                total += Distance(points(i - 1), points(i))
            Next
            ' Walk to the middle of the route.
            Dim remaining As Single = total / 2
            Dim middle As PointF = points(0)
            Dim angle As Single = 0
            For i As Integer = 1 To points.Length - 1
                Dim piece As Single = Distance(points(i - 1), points(i))
                If piece >= remaining AndAlso piece > 0 Then
                    Dim t As Single = remaining / piece
                    middle = New PointF(points(i - 1).X + (points(i).X - points(i - 1).X) * t, points(i - 1).Y + (points(i).Y - points(i - 1).Y) * t)
                    angle = CSng(Math.Atan2(points(i).Y - points(i - 1).Y, points(i).X - points(i - 1).X) * 180 / Math.PI)
                    Exit For
                End If
                remaining -= piece
            Next
            If angle > 90 Then angle -= 180
            If angle < -90 Then angle += 180

            Dim state As GraphicsState = g.Save()
            g.TranslateTransform(middle.X, middle.Y)
            If TextStyle = LinkTextStyle.Rotate Then g.RotateTransform(angle)
            Dim reach As Single = context.Pixels(2000)
            Using format As New StringFormat()
                format.Alignment = StringAlignment.Center
                format.LineAlignment = StringAlignment.Far
                context.DrawText(Text, Font, TextColor, New RectangleF(-reach, -reach, 2 * reach, reach - context.Pixels(2)), format)
            End Using
            g.Restore(state)
        End Sub

        Private Shared Function Distance(ByVal a As PointF, ByVal b As PointF) As Single
            Return CSng(Math.Sqrt((b.X - a.X) ^ 2 + (b.Y - a.Y) ^ 2))
        End Function

    End Class

#End Region

End Namespace
