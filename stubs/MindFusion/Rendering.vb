' Stand-in for MindFusion.Diagramming, written from the DiagramControl's calls: how a diagram is
' drawn, alike in a DiagramView and in Diagram.CreateImage. Items draw in document units on a
' Graphics the caller has scaled by Scale pixels per unit.

Namespace MindFusion.Diagramming

    Friend NotInheritable Class RenderContext

        Friend ReadOnly Graphics As Graphics
        Friend ReadOnly Diagram As Diagram
        ''' <summary>Pixels per document unit, zoom included.</summary>
        Friend ReadOnly Scale As Single

        Friend Sub New(graphics As Graphics, diagram As Diagram, scale As Single)
            Me.Graphics = graphics
            Me.Diagram = diagram
            Me.Scale = scale
        End Sub

        ''' <summary>A length of <paramref name="count"/> screen pixels in document units.</summary>
        Friend Function Pixels(count As Single) As Single
            Return count / Scale
        End Function

        ''' <summary>The font sized in document units, so that it shows at its own size at 100 %; World units count as document units.</summary>
        Friend Function CreateFont(font As Font) As Font
            Dim size As Single = font.SizeInPoints * 96 / 72 / Diagram.PixelsPerUnit
            If font.Unit = GraphicsUnit.World Then size = font.Size
            If font.Unit = GraphicsUnit.Pixel Then size = font.Size / Diagram.PixelsPerUnit
            Return New Font(font.FontFamily, Math.Max(size, 0.01F), font.Style, GraphicsUnit.World)
        End Function

        Friend Sub DrawText(text As String, font As Font, color As Color, bounds As RectangleF, format As StringFormat)
            If String.IsNullOrEmpty(text) OrElse font Is Nothing Then Return
            Using f As Font = CreateFont(font), brush As New SolidBrush(color)
                Graphics.DrawString(text, f, brush, bounds, format)
            End Using
        End Sub

        ''' <summary>Fills the figure moved by the item's shadow offset, if it has a shadow.</summary>
        Friend Sub FillShadow(item As DiagramItem, path As GraphicsPath)
            If (item.ShadowOffsetX = 0 AndAlso item.ShadowOffsetY = 0) OrElse item.ShadowColor.A = 0 Then Return
            Dim state As GraphicsState = Graphics.Save()
            Graphics.TranslateTransform(item.ShadowOffsetX, item.ShadowOffsetY)
            Using brush As New SolidBrush(item.ShadowColor)
                Graphics.FillPath(brush, path)
            End Using
            Graphics.Restore(state)
        End Sub

    End Class

    ''' <summary>Background, items in z-order, selection marks.</summary>
    Friend NotInheritable Class DiagramPainter

        ''' <summary>Pixels across a selection handle.</summary>
        Friend Const HandlePixels As Single = 7

        Private Sub New()
        End Sub

        ''' <summary>Draws <paramref name="area"/> (document units) of the diagram.</summary>
        Friend Shared Sub Paint(g As Graphics, diagram As Diagram, scale As Single, area As RectangleF)
            g.SmoothingMode = SmoothingMode.AntiAlias
            g.TextRenderingHint = Text.TextRenderingHint.AntiAlias
            Dim context As New RenderContext(g, diagram, scale)
            If diagram.BackBrush IsNot Nothing Then
                Using brush As Brush = diagram.BackBrush.CreateGdiBrush(area)
                    g.FillRectangle(brush, area)
                End Using
            End If
            Dim background As Image = diagram.BackgroundImage
            If background IsNot Nothing Then
                g.DrawImage(background, 0, 0, background.Width / diagram.PixelsPerUnit, background.Height / diagram.PixelsPerUnit)
            End If
            For Each item As DiagramItem In diagram.Items
                If item.Visible Then item.Draw(context)
            Next

            ' Selection: a dashed frame (a hatched band for a hosted control) and the handles; a
            ' link's route points.
            Dim size As Single = context.Pixels(HandlePixels)
            Dim mark As Color = Color.FromArgb(40, 80, 200)
            Using framePen As New Pen(mark, context.Pixels(1)) With {.DashStyle = DashStyle.Dash},
                  handlePen As New Pen(mark, context.Pixels(1)),
                  hatch As New HatchBrush(HatchStyle.BackwardDiagonal, mark, Color.Transparent)
                Dim drawHandle As Action(Of PointF) =
                    Sub(p)
                        g.FillRectangle(Brushes.White, p.X - size / 2, p.Y - size / 2, size, size)
                        g.DrawRectangle(handlePen, p.X - size / 2, p.Y - size / 2, size, size)
                    End Sub
                For Each node As DiagramNode In diagram.Selection.Nodes.Where(Function(n) n.Visible)
                    Dim r As RectangleF = node.Bounds
                    If TypeOf node Is ControlNode Then
                        Using band As New GraphicsPath()
                            band.AddRectangle(RectangleF.Inflate(r, context.Pixels(5), context.Pixels(5)))
                            band.AddRectangle(r)
                            g.FillPath(hatch, band)
                        End Using
                    Else
                        g.DrawRectangle(framePen, r.X, r.Y, r.Width, r.Height)
                    End If
                    For Each handle As AdjustmentHandles In DiagramNode.ResizeHandles.Where(AddressOf node.HandleEnabled)
                        drawHandle(node.GetHandlePoint(handle))
                    Next
                Next
                For Each link As DiagramLink In diagram.Selection.Links
                    Array.ForEach(link.GetRoute(), drawHandle)
                Next
            End Using
        End Sub

        ''' <summary>Where an image of <paramref name="size"/> goes in <paramref name="bounds"/>.</summary>
        Friend Shared Function PlaceImage(size As SizeF, bounds As RectangleF, align As MindFusion.Drawing.ImageAlign) As RectangleF
            If align = MindFusion.Drawing.ImageAlign.Stretch Then Return bounds
            If align = MindFusion.Drawing.ImageAlign.Fit Then
                Dim f As Single = Math.Min(bounds.Width / size.Width, bounds.Height / size.Height)
                size = New SizeF(size.Width * f, size.Height * f)
            End If
            Dim name As String = align.ToString()
            Dim x As Single = bounds.X + (bounds.Width - size.Width) / 2
            If name.EndsWith("Left") Then x = bounds.X
            If name.EndsWith("Right") Then x = bounds.Right - size.Width
            Dim y As Single = bounds.Y + (bounds.Height - size.Height) / 2
            If name.StartsWith("Top") Then y = bounds.Y
            If name.StartsWith("Bottom") Then y = bounds.Bottom - size.Height
            Return New RectangleF(x, y, size.Width, size.Height)
        End Function

        ''' <summary>
        ''' Draws a link's end figure with its tip at <paramref name="tip"/>, pointing away from
        ''' <paramref name="tail"/>. The figures are given with the tip at (0, 0), the link coming from
        ''' negative a, b across it, and the figure's size as unit.
        ''' </summary>
        Friend Shared Sub DrawArrowHead(g As Graphics, kind As ArrowHead, tip As PointF, tail As PointF, size As Single, pen As Pen, fill As Brush)
            Dim length As Single = CSng(Math.Sqrt((tip.X - tail.X) ^ 2 + (tip.Y - tail.Y) ^ 2))
            If kind = ArrowHead.None OrElse length = 0 Then Return
            Dim ux As Single = (tip.X - tail.X) / length, uy As Single = (tip.Y - tail.Y) / length
            Dim P As Func(Of Single, Single, PointF) = Function(a, b) New PointF(tip.X + (a * ux - b * uy) * size, tip.Y + (a * uy + b * ux) * size)
            Dim filled As Action(Of PointF()) =
                Sub(points)
                    g.FillPolygon(fill, points)
                    g.DrawPolygon(pen, points)
                End Sub
            Dim circle As Action(Of PointF, Single) =
                Sub(center, radius)
                    g.FillEllipse(fill, center.X - radius * size, center.Y - radius * size, 2 * radius * size, 2 * radius * size)
                    g.DrawEllipse(pen, center.X - radius * size, center.Y - radius * size, 2 * radius * size, 2 * radius * size)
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

    Partial Public Class ShapeNode

        ''' <summary>Shadow, fill, image (clipped to the node), decorations, frame, text.</summary>
        Friend Overrides Sub Draw(context As RenderContext)
            Dim g As Graphics = context.Graphics
            Dim b As RectangleF = Bounds
            Using outline As GraphicsPath = Shape.CreateOutlinePath(b), decorations As GraphicsPath = Shape.CreateDecorationPath(b),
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

        ''' <summary>A box with the caption in a bar at its top.</summary>
        Friend Overrides Sub Draw(context As RenderContext)
            Dim b As RectangleF = Bounds
            Dim bar As New RectangleF(b.X, b.Y, b.Width, Math.Min(b.Height, Font.GetHeight() / context.Diagram.PixelsPerUnit * 1.4F))
            Using outline As New GraphicsPath(), pen As System.Drawing.Pen = Me.Pen.CreateGdiPen(context.Scale)
                outline.AddRectangle(b)
                If Not Transparent Then
                    context.FillShadow(Me, outline)
                    If Brush IsNot Nothing Then
                        Using fill As System.Drawing.Brush = Brush.CreateGdiBrush(b)
                            context.Graphics.FillPath(fill, outline)
                        End Using
                    End If
                    context.Graphics.DrawPath(pen, outline)
                End If
                context.Graphics.DrawLine(pen, b.Left, bar.Bottom, b.Right, bar.Bottom)
            End Using
            context.DrawText(Caption, Font, TextColor, bar, TextFormat)
        End Sub

    End Class

    Partial Public Class ControlNode

        ''' <summary>A plain button face; in a view the hosted control covers it.</summary>
        Friend Overrides Sub Draw(context As RenderContext)
            Dim b As RectangleF = Bounds
            Using pen As System.Drawing.Pen = Me.Pen.CreateGdiPen(context.Scale), face As New System.Drawing.SolidBrush(SystemColors.Control)
                context.Graphics.FillRectangle(face, b)
                context.Graphics.DrawRectangle(pen, b.X, b.Y, b.Width, b.Height)
            End Using
            If Control IsNot Nothing Then context.DrawText(Control.Text, Font, TextColor, Bounds, TextFormat)
        End Sub

    End Class

    Partial Public Class DiagramLink

        ''' <summary>Shadow, line, end figures, text above the middle.</summary>
        Friend Overrides Sub Draw(context As RenderContext)
            Dim g As Graphics = context.Graphics
            Dim route As PointF() = GetRoute()
            Dim drawRoute As Action(Of System.Drawing.Pen) =
                Sub(p)
                    If Style = LinkStyle.Bezier Then g.DrawBezier(p, route(0), route(1), route(2), route(3)) Else g.DrawLines(p, route)
                End Sub
            If (ShadowOffsetX <> 0 OrElse ShadowOffsetY <> 0) AndAlso ShadowColor.A > 0 Then
                Dim state As GraphicsState = g.Save()
                g.TranslateTransform(ShadowOffsetX, ShadowOffsetY)
                Using shadow As System.Drawing.Pen = New MindFusion.Drawing.Pen(ShadowColor, Pen.Width).CreateGdiPen(context.Scale)
                    drawRoute(shadow)
                End Using
                g.Restore(state)
            End If
            Using line As System.Drawing.Pen = Pen.CreateGdiPen(context.Scale)
                drawRoute(line)
            End Using
            Using headPen As System.Drawing.Pen = Me.HeadPen.CreateGdiPen(context.Scale),
                  fill As System.Drawing.Brush = If(Brush, New MindFusion.Drawing.SolidBrush(Color.Black)).CreateGdiBrush(RectangleF.Empty)
                Dim last As Integer = route.Length - 1
                DiagramPainter.DrawArrowHead(g, HeadShape, route(last), route(last - 1), context.Diagram.LinkHeadShapeSize, headPen, fill)
                DiagramPainter.DrawArrowHead(g, BaseShape, route(0), route(1), context.Diagram.LinkBaseShapeSize, headPen, fill)
            End Using
            If Text = "" Then Return

            ' Walk to the middle of the route.
            Dim points As PointF() = GetPolyline()
            Dim pieces As Single() = Enumerable.Range(1, points.Length - 1).Select(
                Function(i) CSng(Math.Sqrt((points(i).X - points(i - 1).X) ^ 2 + (points(i).Y - points(i - 1).Y) ^ 2))).ToArray()
            Dim remaining As Single = pieces.Sum() / 2
            Dim k As Integer = 0
            Do While k < pieces.Length - 1 AndAlso remaining > pieces(k)
                remaining -= pieces(k)
                k += 1
            Loop
            Dim a As PointF = points(k), b As PointF = points(k + 1)
            Dim t As Single = If(pieces(k) = 0, 0, remaining / pieces(k))
            Dim angle As Single = CSng(Math.Atan2(b.Y - a.Y, b.X - a.X) * 180 / Math.PI)
            If angle > 90 Then angle -= 180
            If angle < -90 Then angle += 180

            Dim saved As GraphicsState = g.Save()
            g.TranslateTransform(a.X + (b.X - a.X) * t, a.Y + (b.Y - a.Y) * t)
            If TextStyle = LinkTextStyle.Rotate Then g.RotateTransform(angle)
            Dim reach As Single = context.Pixels(2000)
            Using format As New StringFormat() With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Far}
                context.DrawText(Text, Font, TextColor, New RectangleF(-reach, -reach, 2 * reach, reach - context.Pixels(2)), format)
            End Using
            g.Restore(saved)
        End Sub

    End Class

End Namespace
