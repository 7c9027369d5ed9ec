Imports MindFusion.Drawing

''' <summary>Editing the diagram in the control's view, as a user does.</summary>
Public Class EditTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so every test gets its own shown
    ''' form and control from TestHost.Open, with a fresh ApplikationNr and temp directory, and
    ''' Dispose closes it again.
    ''' </summary>
    Private ReadOnly ctl As DiagramControl.DiagramControl = TestHost.Open()

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Shift is released before the form closes because TestHost.Shift writes to a static
        ' keyboard table shared by the whole process. A test that fails between Shift(True) and
        ' Shift(False) would otherwise leave Shift held for the next test.
        TestHost.Shift(False)
        TestHost.Close(ctl)
    End Sub

    ''' <summary>
    ''' The drop appends the new node at the end of Nodes, so the last entry is the node just
    ''' placed. Without a y argument the node is placed at y = 30, which the arrow-key test relies
    ''' on.
    ''' </summary>
    Private Function Place(ByVal text As String, ByVal x As Single, Optional ByVal y As Single = 30) As ShapeNode
        TestHost.DropTreeNode(ctl, text, x, y)
        Return ctl.Diagram1.Nodes(ctl.Diagram1.Nodes.Count - 1)
    End Function

    Private Sub ClickOn(ByVal node As DiagramNode, Optional ByVal clicks As Integer = 1)
        ' The offset of 3 document units puts the click inside the node near its top-left corner,
        ' clear of the outline and selection handles. For a node at (20, 30) the click lands at
        ' (23, 33).
        TestHost.Click(ctl, node.Bounds.X + 3, node.Bounds.Y + 3, clicks)
    End Sub

    ''' <summary>A click on the first node and a Shift-click on the second.</summary>
    Private Sub SelectBoth(ByVal first As DiagramNode, ByVal second As DiagramNode)
        ' The first plain click replaces any earlier selection, so the second node is always the
        ' last one selected. The align test uses that node as its reference.
        ClickOn(first)
        TestHost.Shift(True)
        ClickOn(second)
        ' Shift is released straight away so that later clicks in the test select rather than
        ' extend.
        TestHost.Shift(False)
    End Sub

    ''' <summary>A shape without object data, drawn in Shapes mode.</summary>
    Private Function DrawShape(ByVal x As Single, ByVal y As Single) As ShapeNode
        ' The Shapes button switches the view to FlowChart behavior, so the drag draws a node 20
        ' by 15 units. DrawShape(20, 20), for example, spans x 20..40 and y 20..35.
        ctl.ToolStripButton5.PerformClick()
        TestHost.Drag(ctl, x, y, x + 20, y + 15)
        ' Switching back to Auswahl (Modify) means later clicks select the shape instead of
        ' drawing another one.
        ctl.ToolStripButton8.PerformClick()
        Return ctl.Diagram1.Nodes(ctl.Diagram1.Nodes.Count - 1)
    End Function

    ''' <summary>The darkest pixel drawn next to document point (x, y).</summary>
    Private Function Pixel(ByVal x As Single, ByVal y As Single) As Color
        ' The image covers the document area from (0, 0), 200 by 100 units. Every point a test
        ' samples must lie inside it.
        Using image = ctl.Diagram1.CreateImage(New Rectangle(0, 0, 200, 100), 100)
            ' Document units are treated as millimetres at 96 pixels per inch. For x = 30: 30 * 96
            ' / 25.4 = 113.39, which CInt rounds to pixel 113.
            Dim px As Integer = CInt(x * 96 / 25.4), py As Integer = CInt(y * 96 / 25.4)
            ' The 3 by 3 block around the point absorbs the rounding of the conversion and
            ' anti-aliased edges. The darkest of the nine pixels is returned, so a thin dark line
            ' next to the point is still found.
            Return Enumerable.Range(-1, 3).SelectMany(Function(dx) Enumerable.Range(-1, 3).Select(Function(dy) image.GetPixel(px + dx, py + dy))).OrderBy(Function(c) c.GetBrightness()).First()
        End Using
    End Function

    <Fact>
    Public Sub DroppingATreeObjectPlacesANodeWithIconNameGuidAndBand()
        ' The object is dropped from the tree at document point (40, 30), and the bounds checks
        ' below expect that corner exactly.
        Dim node = Place("Webserver", 40, 30)
        Dim tag As ShapeTagData = node.Tag
        Assert.Equal("Webserver", node.Text)
        Assert.Equal("Webserver", tag.Name)
        Assert.Equal(tag.Guid, node.HyperLink)
        Assert.NotNull(node.Image)
        Assert.Equal(40, node.Bounds.X, 0)
        Assert.Equal(30, node.Bounds.Y, 0)
        Assert.Equal(Color.White.ToArgb(), CType(node.Brush, SolidBrush).Color.ToArgb())
        ' A drop marks the diagram as changed, so that it counts as unsaved.
        Assert.True(ctl.Diagram1.Dirty)
        ' The band at the bottom of the node is drawn.
        Assert.True(Pixel(node.Bounds.X + node.Bounds.Width / 2, node.Bounds.Y + node.Bounds.Height * 0.71F).GetBrightness() < 0.5)
        ' The Guid text survives parsing and formatting unchanged, so it is kept in the standard
        ' lowercase, hyphenated form.
        Assert.Equal(New Guid(tag.Guid).ToString(), tag.Guid)
    End Sub

    <Fact>
    Public Sub DoubleClickEditsTheObjectDataAndTheNodeTextFollows()
        Dim node = Place("Oracle", 20)
        ' The answer is registered before the double-click because the dialog is modal. ClickOn
        ' does not return until the dialog closes, and the Answer timer keeps ticking inside the
        ' modal loop to fill it in and press OK.
        TestHost.Answer(Of frmDescription)(Sub(f)
                                                Assert.Equal(CType(node.Tag, ShapeTagData).Guid, f.lblGuid.Text)
                                                f.txtName.Text = "Kundendatenbank"
                                                f.txtDescription.Text = "Produktiv"
                                                ' The first column is left empty. The assertion
                                                ' below shows that the second column is DBName.
                                                CType(f.c1db.DataSource, DataTable).Rows.Add(Nothing, "KUNDEN", "Stammdaten")
                                                f.btnOK.PerformClick()
                                            End Sub)
        ' For a node that carries object data, a double-click opens frmDescription. A plain drawn
        ' shape opens frmColorDialog instead.
        ClickOn(node, 2)
        Assert.Equal("Kundendatenbank", node.Text)
        Dim tag As ShapeTagData = node.Tag
        Assert.Equal("Produktiv", tag.Description)
        Assert.Equal("KUNDEN", tag.DB.Rows(0)("DBName"))

        ' Abbrechen keeps the name; the menu entry opens the same dialog.
        TestHost.Answer(Of frmDescription)(Sub(f)
                                                f.txtName.Text = "Anders"
                                                f.btnAbbruch.PerformClick()
                                            End Sub)
        ' The tag is the same object read earlier, so checking tag.Name shows that the cancelled
        ' name never reached the object data either.
        ctl.EigenschaftenToolStripMenuItem.PerformClick()
        Assert.Equal("Kundendatenbank", node.Text)
        Assert.Equal("Kundendatenbank", tag.Name)
    End Sub

    <Fact>
    Public Sub PropertiesDialogEditsLinksContainersAndPlainShapes()
        Dim shape = DrawShape(20, 20)
        ClickOn(shape)
        TestHost.Answer(Of frmColorDialog)(Sub(f)
                                               f.ColorPicker1.Color = Color.Red
                                               f.ColorPicker4.Color = Color.Green
                                               ' The width is entered as text in the combo box. The
                                               ' dialog turns "2" into a pen width of 2.
                                               f.ComboBox2.Text = "2"
                                               f.txtText.Text = "Hallo"
                                               f.btnOK.PerformClick()
                                           End Sub)
        ' A double-click on a shape without object data opens the properties dialog that Answer is
        ' waiting for.
        ClickOn(shape, 2)
        Assert.Equal(Color.Red.ToArgb(), CType(shape.Brush, SolidBrush).Color.ToArgb())
        Assert.Equal(Color.Green.ToArgb(), shape.Pen.Color.ToArgb())
        Assert.Equal(2, shape.Pen.Width)
        Assert.Equal("Hallo", shape.Text)
        ' OK keeps the outline colour that the dialog was opened with, and a width that is no number
        ' keeps the width.
        Dim failure As Exception = Nothing
        ' An exception thrown by OK would surface inside the timer's tick, in the modal loop, not
        ' in the test. So it is caught here and checked once the dialog is gone.
        TestHost.Answer(Of frmColorDialog)(Sub(f)
                                               f.ComboBox2.Text = "breit"
                                               Try
                                                   f.btnOK.PerformClick()
                                               Catch ex As Exception
                                                   failure = ex
                                               End Try
                                           End Sub)
        ClickOn(shape, 2)
        Assert.Null(failure)
        ' Green was set by the earlier dialog, so the pen keeps it even though this run changed no
        ' colour.
        Assert.Equal(Color.Green.ToArgb(), shape.Pen.Color.ToArgb())
        Assert.Equal(2, shape.Pen.Width)

        Dim other = DrawShape(70, 20)
        Dim link = ctl.Diagram1.Factory.CreateDiagramLink(shape, other)
        ' The first shape's right edge is at 40 and the second starts at 70, so x 55 lies on the
        ' link between them. y 27 is near the centre line of both shapes, which span 20..35.
        TestHost.Click(ctl, 55, 27)
        Assert.Contains(link, ctl.Diagram1.Selection.Links)
        ' An orange brush is set before the dialog opens. The check below then shows that the line
        ' dialog changes the pen but leaves the link's brush alone.
        link.Brush = New SolidBrush(Color.Orange)
        TestHost.Answer(Of frmColorDialog)(Sub(f)
                                               ' GrpLine holds the link-only settings, and it
                                               ' appears when the selection is a link.
                                               Assert.True(f.GrpLine.Visible)
                                               f.ColorPicker4.Color = Color.Blue
                                               ' Choosing double makes the base end of the link use
                                               ' the same shape as its head, which the equality
                                               ' check below confirms.
                                               f.rbdouble.Checked = True
                                               f.txtText.Text = "liefert"
                                               f.btnOK.PerformClick()
                                           End Sub)
        ctl.EigenschaftenToolStripMenuItem.PerformClick()
        Assert.Equal(Color.Blue.ToArgb(), link.Pen.Color.ToArgb())
        Assert.Equal(Color.Orange.ToArgb(), CType(link.Brush, SolidBrush).Color.ToArgb())
        Assert.Equal(link.HeadShape, link.BaseShape)
        Assert.Equal("liefert", link.Text)

        ' The container is added in code, not drawn, so it appears without using any edit mode.
        Dim container As New ContainerNode With {.Bounds = New RectangleF(20, 60, 40, 30)}
        ctl.Diagram1.Nodes.Add(container)
        ClickOn(container)
        TestHost.Answer(Of frmColorDialog)(Sub(f)
                                               f.cboxGradient.Checked = True
                                               f.ColorPicker1.Color = Color.Yellow
                                               f.ColorPicker2.Color = Color.Blue
                                               f.txtText.Text = "Rechenzentrum"
                                               f.btnOK.PerformClick()
                                           End Sub)
        ClickOn(container, 2)
        ' With the gradient box ticked, the first and second colour pickers become the two colours
        ' of a linear gradient brush.
        Assert.Equal(New Color() {Color.Yellow, Color.Blue}, CType(container.Brush, LinearGradientBrush).LinearColors)
        Assert.Equal("Rechenzentrum", container.Caption)
    End Sub

    <Fact>
    Public Sub DarstellungGivesAllSelectedObjectsTheBrushAndShadow()
        Dim first = Place("Webserver", 20)
        Dim second = Place("Oracle", 60)
        SelectBoth(first, second)
        ' Both nodes must be selected, since Darstellung applies to the whole selection.
        Assert.Equal(2, ctl.Diagram1.Selection.Nodes.Count)
        TestHost.Answer(Of frmColorDialog)(Sub(f)
                                               f.ColorPicker1.Color = Color.Orange
                                               f.cboxShadow.Checked = True
                                               f.ColorPicker3.Color = Color.Gray
                                               f.btnOK.PerformClick()
                                           End Sub)
        ctl.DarstellungToolStripMenuItem.PerformClick()
        For Each node In {first, second}
            Assert.Equal(Color.Orange.ToArgb(), CType(node.Brush, SolidBrush).Color.ToArgb())
            ' Ticking the shadow box gives an x shadow offset of 1 and uses the third colour
            ' picker as the shadow colour.
            Assert.Equal(1, node.ShadowOffsetX)
            Assert.Equal(Color.Gray.ToArgb(), node.ShadowColor.ToArgb())
        Next
    End Sub

    <Fact>
    Public Sub FontButtonAndMenuSetTheFontOfTheObjects()
        Dim shape = DrawShape(20, 20)
        ClickOn(shape)
        Dim big As New Font(FontFamily.GenericSerif, 14)
        ' The font dialog is matched as a plain modal Form. The handler sets the font and colour
        ' on the control's FontDialog1, and the test's asserts show these are used once the dialog
        ' returns OK.
        TestHost.Answer(Of Form)(Sub(f)
                                     ctl.FontDialog1.Font = big
                                     ctl.FontDialog1.Color = Color.Red
                                     f.DialogResult = DialogResult.OK
                                 End Sub)
        ' The font button applies both the chosen font and the chosen colour to the selected
        ' shape.
        ctl.ToolStripButton13.PerformClick()
        Assert.Equal(14, shape.Font.Size)
        Assert.Equal(Color.Red.ToArgb(), shape.TextColor.ToArgb())

        Dim first = Place("Webserver", 60)
        Dim second = Place("Oracle", 100)
        SelectBoth(first, second)
        Dim small As New Font(FontFamily.GenericSansSerif, 6)
        TestHost.Answer(Of Form)(Sub(f)
                                     ctl.FontDialog1.Font = small
                                     f.DialogResult = DialogResult.OK
                                 End Sub)
        ' The Schriftart menu entry applies the font to every selected node.
        ctl.SchriftartToolStripMenuItem.PerformClick()
        Assert.Equal(6, first.Font.Size)
        Assert.Equal(6, second.Font.Size)

        ' Abbrechen leaves the selected objects as they were.
        TestHost.Answer(Of Form)(Sub(f)
                                     ctl.FontDialog1.Font = big
                                     f.DialogResult = DialogResult.Cancel
                                 End Sub)
        ' FontDialog1 already holds the 14-point font here, so the 6-point size that stays shows
        ' that Cancel applies nothing.
        ctl.ToolStripButton13.PerformClick()
        Assert.Equal(6, first.Font.Size)
    End Sub

    <Fact>
    Public Sub TextAlignmentButtonsAlignTheTextOfTheObject()
        Dim node = Place("Webserver", 20)
        ClickOn(node)
        ' The three buttons set left, right and centred text alignment, which correspond to Near,
        ' Far and Center.
        ctl.ToolStripButton14.PerformClick()
        Assert.Equal(StringAlignment.Near, node.TextFormat.Alignment)
        ctl.ToolStripButton16.PerformClick()
        Assert.Equal(StringAlignment.Far, node.TextFormat.Alignment)
        ctl.ToolStripButton15.PerformClick()
        Assert.Equal(StringAlignment.Center, node.TextFormat.Alignment)
    End Sub

    <Fact>
    Public Sub ImageAlignmentMenuPlacesTheImage()
        Dim node = Place("Webserver", 20)
        ClickOn(node)
        Dim entries As New Dictionary(Of ToolStripMenuItem, ImageAlign) From {
            {ctl.AngepasstToolStripMenuItem, ImageAlign.Fit}, {ctl.GestrecktToolStripMenuItem, ImageAlign.Stretch},
            {ctl.MitteLinksToolStripMenuItem, ImageAlign.MiddleLeft}, {ctl.MitteRechtsToolStripMenuItem, ImageAlign.MiddleRight},
            {ctl.ObenLinksToolStripMenuItem, ImageAlign.TopLeft}, {ctl.ObenRechtsToolStripMenuItem, ImageAlign.TopRight},
            {ctl.ObenZentriertToolStripMenuItem, ImageAlign.TopCenter}, {ctl.BottomToolStripMenuItem, ImageAlign.BottomLeft},
            {ctl.UntenRechtsToolStripMenuItem, ImageAlign.BottomRight}, {ctl.BottomCenterToolStripMenuItem, ImageAlign.BottomCenter},
            {ctl.ZentriertToolStripMenuItem, ImageAlign.Center}}
        ' Each entry is clicked on the same selected node, so each click must replace the
        ' alignment set by the one before.
        For Each entry In entries
            entry.Key.PerformClick()
            Assert.Equal(entry.Value, node.ImageAlign)
        Next
    End Sub

    <Fact>
    Public Sub AlignMenuLinesTheSelectionUpWithTheLastSelectedObject()
        Dim small = Place("Webserver", 20, 20)
        Dim big = Place("Oracle", 60, 40)
        ' The big node is the reference, at x 60..100 and y 40..70. Each edge the small node is
        ' moved to comes from these bounds: right 100, bottom 70, left 60, top 40.
        big.Bounds = New RectangleF(60, 40, 40, 30)
        SelectBoth(small, big)
        ctl.RechtsToolStripMenuItem.PerformClick()
        Assert.Equal(100, small.Bounds.Right, 0)
        Assert.Equal(100, big.Bounds.Right, 0)
        ctl.UntenToolStripMenuItem.PerformClick()
        Assert.Equal(70, small.Bounds.Bottom, 0)
        Assert.Equal(70, big.Bounds.Bottom, 0)
        ctl.LinksToolStripMenuItem1.PerformClick()
        Assert.Equal(60, small.Bounds.Left, 0)
        ctl.ObenToolStripMenuItem.PerformClick()
        Assert.Equal(40, small.Bounds.Top, 0)
        ' The last selected node never moves, which shows the alignment is taken from it.
        Assert.Equal(New RectangleF(60, 40, 40, 30), big.Bounds)
    End Sub

    <Fact>
    Public Sub ZOrderMenuPutsTheObjectBehindOrInFront()
        Dim back = DrawShape(20, 20)
        back.Brush = New SolidBrush(Color.Red)
        Dim front = DrawShape(60, 20)
        front.Brush = New SolidBrush(Color.Blue)
        ' The blue shape is moved onto the red one, which spans 20..40 by 20..35. Point (30, 30)
        ' then lies in both, and the shape drawn later covers it.
        front.Bounds = New RectangleF(25, 25, 20, 15)
        Assert.Equal(Color.Blue.ToArgb(), Pixel(30, 30).ToArgb())
        ClickOn(front)
        ' Sending the blue shape behind makes the red one visible at the shared point. Bringing it
        ' forward again restores blue.
        ctl.InDenHintergrundToolStripMenuItem.PerformClick()
        Assert.Equal(Color.Red.ToArgb(), Pixel(30, 30).ToArgb())
        ctl.InDenVordergrundToolStripMenuItem.PerformClick()
        Assert.Equal(Color.Blue.ToArgb(), Pixel(30, 30).ToArgb())
    End Sub

    <Fact>
    Public Sub CopyPasteAndArrowKeys()
        Dim node = Place("Webserver", 20)
        ClickOn(node)
        TestHost.Key(ctl, Keys.Control Or Keys.C)
        TestHost.Key(ctl, Keys.Control Or Keys.V)
        Assert.Equal(2, ctl.Diagram1.Nodes.Count)
        ' The pasted copy is the second node in the collection.
        Dim copy As ShapeNode = ctl.Diagram1.Nodes(1)
        Assert.Equal("Webserver", copy.Text)
        ' Pasting offsets the copy by 10 units to the right of the original. The tolerance allows
        ' for one decimal digit.
        Assert.Equal(node.Bounds.X + 10, copy.Bounds.X, 1)

        ctl.KopierenToolStripMenuItem.PerformClick()
        ctl.EinfügenToolStripMenuItem.PerformClick()
        ' The Kopieren and Einfügen menu entries do the same as Ctrl+C and Ctrl+V, so a third node
        ' appears.
        Assert.Equal(3, ctl.Diagram1.Nodes.Count)

        ' Einfügen with no diagram objects on the clipboard adds nothing.
        Clipboard.SetText("Text")
        ' The selection is cleared so that nothing selected could be pasted from another source.
        ctl.Diagram1.Selection.Clear()
        ctl.PasteToolStripMenuItem.PerformClick()
        Assert.Equal(3, ctl.Diagram1.Nodes.Count)

        ClickOn(node)
        TestHost.Key(ctl, Keys.Right)
        TestHost.Key(ctl, Keys.Down)
        ' Each arrow key moves the selection by one unit: x 20 becomes 21, and the default y of 30
        ' becomes 31.
        Assert.Equal(21, node.Bounds.X, 0)
        Assert.Equal(31, node.Bounds.Y, 0)
    End Sub

    ''' <summary>Mono's X11 clipboard carries no images, so the new object has none here.</summary>
    <Fact>
    Public Sub ClipboardImageBecomesANewObject()
        Clipboard.SetImage(New Bitmap(30, 20))
        ' The paste-image button adds a new node from the clipboard content. Its text, its
        ' location at (10, 10) and its top-centre image alignment are checked below.
        ctl.ToolStripButton17.PerformClick()
        Dim node As ShapeNode = ctl.Diagram1.Nodes.Single()
        Assert.Equal("Pasted Object", node.Text)
        Assert.Equal(CType(node.Tag, ShapeTagData).Guid, node.HyperLink)
        Assert.Equal(New PointF(10, 10), node.Bounds.Location)
        Assert.Equal(ImageAlign.TopCenter, node.ImageAlign)
    End Sub

    <Fact>
    Public Sub ExportWritesTheDiagramUnderTheChosenName()
        Dim node = Place("Webserver", 20)
        node.Brush = New SolidBrush(Color.Blue)
        ' TempFilePath ends with a directory separator, so appending the name gives a file inside
        ' the test's own temp directory.
        Dim file = ctl.TempFilePath & "Export.png"
        ctl.SaveFileDialog1.FileName = file
        ' The handler finds the save dialog's button by its caption and presses it, so the file
        ' name set above is accepted.
        TestHost.Answer(Of Form)(Sub(f) f.Controls.OfType(Of Button)().First(Function(b) b.Text = "Save").PerformClick())
        ctl.ToolStripButton4.PerformClick()
        Using image As New Bitmap(file)
            ' Document point (25, 40) becomes pixel (94, 151) by the 96-per-inch conversion. The
            ' point is 5 units right of and 10 below the node's corner, inside the blue fill.
            Assert.Equal(Color.Blue.ToArgb(), image.GetPixel(CInt(25 * 96 / 25.4), CInt(40 * 96 / 25.4)).ToArgb())
        End Using

        ' Abbrechen writes no file, not even under the name chosen before.
        node.Brush = New SolidBrush(Color.Red)
        TestHost.Answer(Of Form)(Sub(f) f.Controls.OfType(Of Button)().First(Function(b) b.Text = "Cancel").PerformClick())
        ctl.ToolStripButton4.PerformClick()
        ' The node is now red, so a blue pixel shows that the file from the earlier export was
        ' left untouched.
        Using image As New Bitmap(file)
            Assert.Equal(Color.Blue.ToArgb(), image.GetPixel(CInt(25 * 96 / 25.4), CInt(40 * 96 / 25.4)).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub ZoomButtonsZoomTheView()
        ' Zoom is measured by where document point (50, 50) falls in the view. A larger client x
        ' means a larger scale.
        Dim before = ctl.DiagramView1.DocToClient(New PointF(50, 50))
        ctl.ToolStripButton3.PerformClick()
        Dim zoomedIn = ctl.DiagramView1.DocToClient(New PointF(50, 50))
        Assert.True(zoomedIn.X > before.X)
        ' The first zoom-out undoes part of the zoom-in. The second one has to bring the point
        ' left of where it started.
        ctl.ToolStripButton2.PerformClick()
        ctl.ToolStripButton2.PerformClick()
        Assert.True(ctl.DiagramView1.DocToClient(New PointF(50, 50)).X < before.X)
    End Sub

    <Fact>
    Public Sub BackgroundListChangesTheBackgroundImage()
        ' Choosing an entry in the list loads that background image. The corner pixel is compared
        ' with the colour each image shows there.
        ctl.ToolStripComboBox1.SelectedItem = "Background_Image1.png"
        Assert.Equal(Color.FromArgb(235, 242, 250).ToArgb(), Pixel(5, 5).ToArgb())
        ctl.ToolStripComboBox1.SelectedItem = "Background_Image2.png"
        Assert.Equal(Color.White.ToArgb(), Pixel(5, 5).ToArgb())
    End Sub

    <Fact>
    Public Sub EditModesButtonsAndMenuEntries()
        Dim modes = New(Button As ToolStripButton, Menu As ToolStripMenuItem, Behavior As Behavior)() {
            (ctl.ToolStripButton5, ctl.ShapesToolStripMenuItem, Behavior.FlowChart),
            (ctl.ToolStripButton6, ctl.LinksToolStripMenuItem, Behavior.LinkShapes),
            (ctl.ToolStripButton7, ctl.VerbinderToolStripMenuItem, Behavior.DrawControls),
            (ctl.ToolStripButton18, ctl.KeineAktionToolStripMenuItem, Behavior.DoNothing),
            (ctl.ToolStripButton8, ctl.AuswahlToolStripMenuItem, Behavior.Modify)}
        For Each mode In modes
            ' For each mode, the menu entry is tried first and then the toolbar button. Both must
            ' set the same behavior.
            mode.Menu.PerformClick()
            Assert.Equal(mode.Behavior, ctl.DiagramView1.Behavior)
            ' Exactly one mode button is checked after a menu click: the button of that mode.
            Assert.Equal(New ToolStripButton() {mode.Button}, modes.Select(Function(m) m.Button).Where(Function(b) b.Checked).ToArray())
            ctl.ToolStripButton9.PerformClick()
            mode.Button.PerformClick()
            Assert.Equal(mode.Behavior, ctl.DiagramView1.Behavior)
        Next

        ' Shapes draws a shape, Container a button, Verbinder a link, Keine Aktion nothing, Auswahl moves.
        Dim shape = DrawShape(20, 20)
        ctl.ToolStripButton7.PerformClick()
        ' In Verbinder (DrawControls) mode, a drag over empty space adds a control node holding a
        ' button.
        TestHost.Drag(ctl, 80, 20, 110, 35)
        Dim button = CType(ctl.Diagram1.Nodes(1), ControlNode).Control
        Assert.Equal("Button2", button.Text)
        ctl.ToolStripButton6.PerformClick()
        ' The drag starts inside the shape (20..40) and ends inside the button node (80..110), so
        ' a link joins them.
        TestHost.Drag(ctl, 30, 27, 95, 27)
        Assert.Equal(1, ctl.Diagram1.Links.Count)
        ctl.ToolStripButton18.PerformClick()
        ' With Keine Aktion, neither a drag over empty space nor one over the shape creates or
        ' moves anything: two nodes remain and y stays 20.
        TestHost.Drag(ctl, 20, 60, 50, 80)
        TestHost.Drag(ctl, 25, 25, 25, 45)
        Assert.Equal(2, ctl.Diagram1.Nodes.Count)
        Assert.Equal(20, shape.Bounds.Y, 0)
        ctl.ToolStripButton8.PerformClick()
        ' In Auswahl mode the same drag moves the shape down by 20, from y 20 to 40.
        TestHost.Drag(ctl, 25, 25, 25, 45)
        Assert.Equal(40, shape.Bounds.Y, 0)
    End Sub

    <Fact>
    Public Sub LinkHeadAndStyleApplyToLinksDrawnFromThenOn()
        ' The head chosen in the list becomes the diagram's default head shape, here Circle.
        ctl._connectorList.SelectedIndex = 4
        Assert.Equal(ArrowHead.Circle, ctl.Diagram1.LinkHeadShape)
        ctl._connectorTypeCombo.SelectedIndex = 1
        Assert.Equal(LinkStyle.Bezier, ctl.Diagram1.LinkStyle)
        ' Cascading links get 3 segments. Returning to Polyline sets 1 segment again.
        ctl._connectorTypeCombo.SelectedIndex = 2
        Assert.Equal(LinkStyle.Cascading, ctl.Diagram1.LinkStyle)
        Assert.Equal(3S, ctl.Diagram1.LinkSegments)
        ctl._connectorTypeCombo.SelectedIndex = 0
        Assert.Equal(LinkStyle.Polyline, ctl.Diagram1.LinkStyle)
        Assert.Equal(1S, ctl.Diagram1.LinkSegments)

        DrawShape(20, 20)
        DrawShape(80, 20)
        ctl.ToolStripButton6.PerformClick()
        ' The drag joins the two drawn shapes, at 20..40 and 80..100, and the new link takes the
        ' head chosen earlier.
        TestHost.Drag(ctl, 30, 27, 90, 27)
        Assert.Equal(ArrowHead.Circle, ctl.Diagram1.Links(0).HeadShape)
    End Sub

    <Fact>
    Public Sub LibraryShapesAreDraggedFromTheSymbolsTab()
        ' Tab 1 holds the symbol list. The drag data carries the library Shape under the type's
        ' full name as its format.
        ctl.Navigator.SelectedIndex = 1
        Dim textbox = ctl.ShapeListBox1.Shapes.First(Function(s) s.DisplayName = "Textbox")
        Dim screen As Point = ctl.DiagramView1.PointToScreen(ctl.DiagramView1.DocToClient(New PointF(50, 50)))
        Dim e As New DragEventArgs(New DataObject(GetType(Shape).FullName, textbox), 0, screen.X, screen.Y, DragDropEffects.Copy, DragDropEffects.None)
        TestHost.Raise(ctl.DiagramView1, "OnDragEnter", e)
        TestHost.Raise(ctl.DiagramView1, "OnDragDrop", e)
        Dim node As ShapeNode = ctl.Diagram1.Nodes.Single()
        Assert.Same(textbox, node.Shape)
        Assert.Equal("Textbox", node.Text)
        Assert.True(node.Transparent)
        ' A library shape adds a transparent node with the shape's name and no object data.
        Assert.Null(node.Tag)
    End Sub

    <Fact>
    Public Sub SelectionAndContextMenuFollowTheClickedObjects()
        Dim tree = Place("Webserver", 20)
        Dim shape = DrawShape(60, 20)
        ' The same event object is reused for each Opening. Cancel stays set once it is true, so
        ' it is reset before the last check.
        Dim opening As New ComponentModel.CancelEventArgs

        ClickOn(shape)
        ' With one plain shape selected, Eigenschaften is enabled, alignment needs more than one
        ' object, and Darstellung is hidden.
        TestHost.Raise(ctl.ContextMenuStrip1, "OnOpening", opening)
        Assert.True(ctl.EigenschaftenToolStripMenuItem.Enabled)
        Assert.False(ctl.AusrichtenToolStripMenuItem.Enabled)
        Assert.False(ctl.DarstellungToolStripMenuItem.Available)

        ClickOn(tree)
        Assert.Equal(New DiagramNode() {tree}, ctl.Diagram1.Selection.Nodes.ToArray())
        TestHost.Raise(ctl.ContextMenuStrip1, "OnOpening", opening)
        ' A node with object data shows Darstellung and the image alignment entry.
        Assert.True(ctl.DarstellungToolStripMenuItem.Available)
        Assert.True(ctl.BildAusrichungToolStripMenuItem.Available)

        TestHost.Shift(True)
        ClickOn(shape)
        TestHost.Raise(ctl.ContextMenuStrip1, "OnOpening", opening)
        ' While Shift is held, opening the context menu is cancelled.
        Assert.True(opening.Cancel)
        TestHost.Shift(False)
        Assert.Equal(2, ctl.Diagram1.Selection.Nodes.Count)
        ' The Shift-click adds the shape to the selection with all its adjustment handles enabled.
        Assert.Equal(AdjustmentHandles.All, shape.EnabledHandles)
        opening.Cancel = False
        TestHost.Raise(ctl.ContextMenuStrip1, "OnOpening", opening)
        Assert.False(opening.Cancel)
        ' With two nodes selected, Eigenschaften is disabled and alignment is enabled.
        Assert.False(ctl.EigenschaftenToolStripMenuItem.Enabled)
        Assert.True(ctl.AusrichtenToolStripMenuItem.Enabled)

        Dim link = ctl.Diagram1.Factory.CreateDiagramLink(tree, shape)
        ' The click's x lies midway between the tree node's right edge and the shape's left edge.
        ' Its y is the mean of both nodes' vertical centres, so it falls on the link.
        TestHost.Click(ctl, (tree.Bounds.Right + shape.Bounds.Left) / 2, (tree.Bounds.Top + tree.Bounds.Bottom + shape.Bounds.Top + shape.Bounds.Bottom) / 4)
        Assert.Equal(New DiagramLink() {link}, ctl.Diagram1.Selection.Links.ToArray())
        ClickOn(tree)
        ' Clicking a node replaces the selection, so the link drops out of it.
        Assert.Empty(ctl.Diagram1.Selection.Links)
    End Sub
End Class
