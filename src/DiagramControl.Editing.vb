' Handles editing for the diagram control. It offers a list of arrowheads, each drawn with a live
' preview, plus a link-style combo, and both write their choice into Diagram1. Dropping a tree
' entry on the view creates a framed shape node that carries tag data. The selection and click
' handlers record the current item in TmpNode and its kind in NodeType, and the double-click
' handler and the properties menu later read both to pick an editor. Save_All writes the diagram
' as XML and JPEG to the temp path and stores each tagged shape node and its related tables
' through SQL data adapters.
Imports System
Imports MindFusion.Diagramming
Imports MindFusion.Diagramming.WinForms
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.ComponentModel
Partial Public Class DiagramControl
    Inherits System.Windows.Forms.UserControl

#Region " Combo for line style "

    ''' <summary>
    ''' Builds a 17-entry arrowhead table (indexes 0 to 16) and fills the list in the same order, so
    ''' a list index is also an index into _connectors; the drawing and selection handlers below
    ''' depend on that. Setting both selected indexes to 0 lets the change handlers apply the first
    ''' entries to Diagram1 whenever this changes the selection.
    ''' </summary>
    Private Sub Load_Connectors()
        _connectors = New Connector(16) {New Connector(ArrowHead.None, "None"), New Connector(ArrowHead.Arrow, "DiagramLink"), New Connector(ArrowHead.BackSlash, "Back slash"), _
            New Connector(ArrowHead.BowArrow, "Bow arrow"), New Connector(ArrowHead.Circle, "Circle"), New Connector(ArrowHead.DoubleArrow, "Double arrow"), _
            New Connector(ArrowHead.Pentagon, "Pentagon"), New Connector(ArrowHead.PointerArrow, "Pointer"), New Connector(ArrowHead.Quill, "Quill"), _
            New Connector(ArrowHead.Reversed, "Reversed"), New Connector(ArrowHead.RevTriangle, "Reversed triangle"), _
            New Connector(ArrowHead.RevWithCirc, "Reversed with Circle"), New Connector(ArrowHead.RevWithLine, "Reversed with Line"), _
            New Connector(ArrowHead.Rhombus, "Rhombus"), New Connector(ArrowHead.Slash, "Slash"), New Connector(ArrowHead.Tetragon, "Tetragon"), _
            New Connector(ArrowHead.Triangle, "Triangle")}

        For Each c As Connector In _connectors
            _connectorList.Items.Add(c.Name)
        Next
        _connectorTypeCombo.SelectedIndex = 0
        _connectorList.SelectedIndex = 0
    End Sub

    'handle the MeasureItem event to define bigger item height
    Private Sub _connectorList_MeasureItem(ByVal sender As Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs) Handles _connectorList.MeasureItem

        ' The 32 px height holds the 24 px preview drawn at a 4 px top offset and matches the 32
        ' px left gap reserved for it.
        e.ItemHeight = 32
    End Sub

    ''' <summary>
    ''' Paints one item's background and text but leaves the left 32 px for the caller's preview. A
    ''' selected item gets a 1 px inset yellow fill with a goldenrod frame; any other item gets a
    ''' white fill over its full bounds.
    ''' </summary>
    Private Sub ListBox_DrawItem(ByVal lb As ListBox, ByVal e As DrawItemEventArgs)
        Dim rect As Rectangle = e.Bounds
        ' Shrinks the rectangle by 1 px on each side so the frame stays inside the item; bounds
        ' (0,0,200,32) become (1,1,198,30).
        rect.Inflate(-1, -1)

        ' The text starts 32 px to the right of the item's left edge, after the preview area, and
        ' is centered vertically by the string format.
        Dim trect As New RectangleF(e.Bounds.Left + 32, e.Bounds.Top, e.Bounds.Width - 32, e.Bounds.Height)

        Dim textBrush As New SolidBrush(Color.Black)
        Dim framePen As New Pen(Color.Goldenrod)
        Dim selBrush As New SolidBrush(Color.LightYellow)
        Dim sf As StringFormat = StringFormat.GenericDefault
        sf.LineAlignment = StringAlignment.Center

        ' Tests the Selected flag within the combined state bits.
        If (e.State And DrawItemState.Selected) > 0 Then
            'Selected items are always drawn with background and frame
            e.Graphics.FillRectangle(selBrush, rect)
            e.Graphics.DrawRectangle(framePen, rect)
        Else
            Dim backBrush As New SolidBrush(Color.White)
            e.Graphics.FillRectangle(backBrush, e.Bounds)
            backBrush.Dispose()
        End If
        ' Expects a valid e.Index, which the calling handler checks first.
        e.Graphics.DrawString(lb.Items(e.Index).ToString(), lb.Font, textBrush, trect, sf)
        textBrush.Dispose()
        framePen.Dispose()
        selBrush.Dispose()
    End Sub


    'define the DrawItem event handler for the list box
    Private Sub _connectorList_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles _connectorList.DrawItem

        ' Any exception raised while painting is caught, and the item stays as painted up to that
        ' point.
        Try
            ' The index is -1 when there is no item to draw, for example when the list is empty.
            If e.Index < 0 Then
                Return
            End If

            ListBox_DrawItem(_connectorList, e)


            ' The hidden diagram's background matches the item's background so that the copied
            ' preview blends into the row.
            If (e.State And DrawItemState.Selected) > 0 Then
                _hidden.BackBrush = New MindFusion.Drawing.SolidBrush(Color.LightYellow)
            Else
                _hidden.BackBrush = New MindFusion.Drawing.SolidBrush(Color.White)
            End If

            ' Clearing on every draw leaves exactly one link in the hidden diagram for this item's
            ' preview.
            _hidden.ClearAll()

            ' Two narrow nodes, at x -4 and x 18, give a short link between them; both are hidden
            ' on the next lines so that only the link and its head show in the image.
            Dim n1 As ShapeNode = _hidden.Factory.CreateShapeNode(-4, 1, 5, 24)
            Dim n2 As ShapeNode = _hidden.Factory.CreateShapeNode(18, 1, 5, 24)
            Dim dl As DiagramLink = _hidden.Factory.CreateDiagramLink(n1, n2)

            n1.Visible = False
            n2.Visible = False

            ' The head comes from the table entry at the same index as the list item.
            dl.HeadShape = _connectors(e.Index).Head

            ' show a preview of the link we're about to select

            Dim b As Bitmap = _hidden.CreateImage()
            ' The preview goes into a 24×24 square that starts 3 px right and 4 px down, inside
            ' the reserved left gap.
            Dim r As New Rectangle(e.Bounds.Left + 3, e.Bounds.Top + 4, 24, 24)

            ' Copies the 26×26 source region that starts at pixel (1,1) of the rendered image and
            ' scales it into the 24×24 target.
            e.Graphics.DrawImage(b, r, 1, 1, 26, 26, GraphicsUnit.Pixel)

            b.Dispose()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub _connectorList_SelectedIndexChanged( _
    ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _connectorList.SelectedIndexChanged
        ' SelectedIndex is -1 when nothing is selected.
        Dim index As Integer = _connectorList.SelectedIndex


        ' Ignores any index outside the table, so a cleared selection leaves the current head
        ' shape unchanged.
        If (index < 0 Or index >= _connectors.Length) Then
            Return
        End If


        ' Sets the diagram's LinkHeadShape from the table entry at the chosen index.
        Diagram1.LinkHeadShape = _connectors(index).Head


    End Sub
    Private Sub _connectorTypeCombo_SelectedValueChanged( _
        ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _connectorTypeCombo.SelectedValueChanged
        Dim ls As MindFusion.Diagramming.LinkStyle = LinkStyle.Bezier
        Dim segsCount As Short = 1

        ' Combo order is Polyline, Bezier, Perpendicular (Cascading). Any other index keeps Bezier
        ' with one segment. Cascading links get 3 segments.
        Select Case _connectorTypeCombo.SelectedIndex
            Case 0
                ls = LinkStyle.Polyline
            Case 1
                ls = LinkStyle.Bezier
            Case 2
                ls = LinkStyle.Cascading
                segsCount = 3
        End Select

        Diagram1.LinkStyle = ls
        ' The segment count is always written together with the style, so moving from Cascading
        ' back to another style resets it to 1.
        Diagram1.LinkSegments = segsCount

    End Sub
#End Region

    Private Sub DiagramView1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DiagramView1.Click
        ' A click on the view clears the flag that the selection handlers below set to True.
        Node_Selected = False
    End Sub

    ''' <summary>
    ''' Finds the last backslash by calling InStr repeatedly and keeps the text up to and including
    ''' it. With no backslash at all, the last position stays 0, Mid returns an empty string, and
    ''' the result is just "\".
    ''' </summary>
    Private Function GetAppPath() As String

        'Declare Variables
        Dim strAppPath As String
        ' Returns the folder of the executing assembly with a trailing backslash. For example,
        ' "C:\App\bin\x.dll" gives "C:\App\bin\"; slashes count as backslashes, so "/app/x.dll"
        ' gives "\app\".
        Dim strExecutable As String = System.Reflection.Assembly.GetExecutingAssembly.Location.Replace("/", "\")
        Dim intDelimiterPos As Integer
        Dim intLastDelimiterPos As Integer

        'Set the current location
        intDelimiterPos = 0

        'Parse the current location to various substrings, looping to
        '       find the last used "\".  The system will not run off the end
        '       of the string looking for a substring.  It will quit once
        '       it gets to a point where it finds no requested substring.
        Do While True
            ' InStr is 1-based; starting one past the previous hit moves to the next backslash,
            ' and it returns 0 once none is left, which ends the loop.
            intDelimiterPos = InStr(intDelimiterPos + 1, strExecutable, "\", CompareMethod.Text)
            If intDelimiterPos = 0 Then
                'Found the last "\"
                If Not Strings.Right(Mid(strExecutable, 1, intLastDelimiterPos), 1) = "\" Then
                    'Make sure that we have the "\" at the end of the string
                    strAppPath = Mid(strExecutable, 1, intLastDelimiterPos) & "\"
                Else
                    'we are good to go
                    strAppPath = Mid(strExecutable, 1, intLastDelimiterPos)
                End If
                Exit Do
            End If
            intLastDelimiterPos = intDelimiterPos
        Loop

        Return strAppPath

    End Function

    Private Sub DiagramView1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles DiagramView1.DragEnter
        ' Only drags that carry text are accepted; a drag with any other data gets the None
        ' effect.
        If e.Data.GetDataPresent(DataFormats.Text) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub


    ''' <summary>
    ''' Builds a 0–100 square outline. The third template array holds a smaller rectangle from
    ''' (5,71) to (95,95) in the lower part of the square.
    ''' </summary>
    Private Function New_ObjectShape() As Shape
        Dim shapeElems(3) As ElementTemplate
        shapeElems(0) = New LineTemplate(0, 0, 100, 0)
        shapeElems(1) = New LineTemplate(100, 0, 100, 100)
        shapeElems(2) = New LineTemplate(100, 100, 0, 100)
        shapeElems(3) = New LineTemplate(0, 100, 0, 0)


        Dim zielShape As MindFusion.Diagramming.Shape
        zielShape = New Shape(shapeElems, New ElementTemplate() {}, New ElementTemplate() {New LineTemplate(5, 71, 95, 71), New LineTemplate(95, 71, 95, 95), New LineTemplate(95, 95, 5, 95), New LineTemplate(5, 95, 5, 71)}, Drawing2D.FillMode.Winding, "123123")


        Return zielShape
    End Function
    ''' <summary>
    ''' Builds a 100×2 band outline and passes Nothing as the third template array.
    ''' </summary>
    Private Function New_Line() As Shape

        Dim zielShape As MindFusion.Diagramming.Shape

        Dim shapeElems1(3) As ElementTemplate
        shapeElems1(0) = New LineTemplate(0, 0, 100, 2)
        shapeElems1(1) = New LineTemplate(100, 0, 100, 2)
        shapeElems1(2) = New LineTemplate(100, 2, 0, 2)
        shapeElems1(3) = New LineTemplate(0, 2, 0, 0)
        zielShape = New Shape(shapeElems1, New ElementTemplate() {}, Nothing, Drawing2D.FillMode.Winding, "test")

        Return zielShape
    End Function

    Private Sub DiagramView1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles DiagramView1.DragDrop
        'neues Knoten erzeugen
        If Navigator.SelectedIndex = 1 Then
            Exit Sub

        Else

            Dim realpunkt As System.Drawing.PointF
            Dim posi As Point

            ' Converts the drop point from screen to view-client coordinates, then to document
            ' coordinates.
            Dim dropPointS As Point = DiagramView1.PointToClient(New System.Drawing.Point(e.X, e.Y))
            Dim dropPoint As System.Drawing.PointF = DiagramView1.ClientToDoc(dropPointS)
            Dim newNode As ShapeNode = New ShapeNode(Diagram1)
            Diagram1.Nodes.Add(newNode)
            ' The node's image and tag data come from the tree's current selection, not from the
            ' dragged text; a drop with no selected tree node throws here.
            newNode.Image = ImageList2.Images(TreeObjekte.SelectedNode.SelectedImageIndex)
            newNode.ImageAlign = MindFusion.Drawing.ImageAlign.TopCenter

            ' The tag's Guid becomes the node's hyperlink and shape id, and its Name becomes the
            ' displayed text.
            Dim ta As New ShapeTagData(TreeObjekte.SelectedNode.Text)
            newNode.Tag = ta
            newNode.HyperLink = ta.Guid
            newNode.Text = ta.Name
            newNode.Shape.Id = ta.Guid
            newNode.Shape = New_ObjectShape()
            newNode.Brush = New MindFusion.Drawing.SolidBrush(Color.White)
            newNode.ShadowOffsetX = 0
            newNode.ShadowOffsetY = 0
            newNode.ShadowColor = Color.Transparent
            posi.X = e.X - (Left + Navigator.Width)
            posi.Y = e.Y - Top
            realpunkt = DiagramView1.ClientToDoc(posi)

            newNode.Move(realpunkt.X, realpunkt.Y)
            ' The second Move sets the final position, which is the drop point in document
            ' coordinates.
            newNode.Move(dropPoint.X, dropPoint.Y)
        End If

    End Sub


    Private Sub Diagram1_LinkClicked(ByVal sender As Object, ByVal e As MindFusion.Diagramming.LinkEventArgs) Handles Diagram1.LinkClicked

        ' Records the link as the current item with type 0, so a double-click or the properties
        ' menu opens the color dialog for it.
        TmpNode = e.Link
        NodeType = 0
        e.Link.TextStyle = MindFusion.Diagramming.LinkTextStyle.Rotate
        ' With Shift held, the link is added to the selection; otherwise it replaces the selected
        ' links.
        If (My.Computer.Keyboard.ShiftKeyDown) Then
            Diagram1.Selection.Links.Add(e.Link)
        Else
            Diagram1.Selection.Links.Clear()
            Diagram1.Selection.Links.Add(e.Link)
        End If


    End Sub

    Private Sub Diagram1_LinkDeselected(ByVal sender As Object, ByVal e As MindFusion.Diagramming.LinkEventArgs) Handles Diagram1.LinkDeselected
        ' Node_Selected tracks whether a link or node is selected; the selected and deselected
        ' handlers keep it in step with the diagram.
        Node_Selected = False
    End Sub

    Private Sub Diagram1_LinkSelected(ByVal sender As Object, ByVal e As MindFusion.Diagramming.LinkEventArgs) Handles Diagram1.LinkSelected
        Node_Selected = True
    End Sub

    Private Sub Diagram1_NodeClicked(ByVal sender As Object, ByVal e As MindFusion.Diagramming.NodeEventArgs) Handles Diagram1.NodeClicked
        Try
            ' Shift-click turns on the rotate handle and text rotation, then adds the node to the
            ' selection. The cast throws for nodes that are not ShapeNodes, and the catch then
            ' ends the handler before the node is added.
            If (My.Computer.Keyboard.ShiftKeyDown) Then
                Dim n As ShapeNode = CType(e.Node, ShapeNode)
                e.Node.EnabledHandles = e.Node.EnabledHandles Or AdjustmentHandles.Rotate
                n.RotateText = True
                Diagram1.Selection.Nodes.Add(e.Node)
            Else
                ' A plain click makes the node the only selected item.
                Diagram1.Selection.Clear()
                Diagram1.Selection.AddItem(e.Node)
            End If
        Catch
        End Try


    End Sub

    Private Sub Diagram1_NodeCreated(ByVal sender As Object, ByVal e As MindFusion.Diagramming.NodeEventArgs) Handles Diagram1.NodeCreated

        ' A new Button control node gets a caption from the node count at creation time, for
        ' example "Button3" when the diagram holds three nodes.
        If TypeOf (e.Node) Is ControlNode Then
            Dim ctrlNode As ControlNode = CType(e.Node, ControlNode)
            ' set a Text property just
            ' for aesthetic reason
            If TypeOf (ctrlNode.Control) Is Button Then
                Dim b As Button = CType(ctrlNode.Control, Button)
                b.Text = "Button" & (Diagram1.Nodes.Count).ToString
            End If

        End If
        Try
            If TypeOf (e.Node) Is ShapeNode Then
                Dim shpNode As ShapeNode = CType(e.Node, ShapeNode)
                ' Shape nodes whose shape's DisplayName is "Textbox" get that text and a
                ' transparent body.
                If shpNode.Shape.DisplayName = "Textbox" Then
                    Try
                        shpNode.Text = "Textbox"
                        shpNode.Transparent = True
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try
                End If
            End If
        Catch ev As Exception

        End Try



    End Sub

    Private Sub Diagram1_NodeDeselected(ByVal sender As Object, ByVal e As MindFusion.Diagramming.NodeEventArgs) Handles Diagram1.NodeDeselected
        Node_Selected = False
    End Sub


    ' Parameter nodetype
    ' ---------------------
    ' 0 = Link
    ' 1 = Container
    ' 2 = ShapeNode ohne Text
    ' 3 = ShapeNode mit Text

    Private Sub diagram_NodeDoubleClicked(ByVal sender As System.Object, _
        ByVal e As MindFusion.Diagramming.NodeEventArgs) Handles Diagram1.NodeDoubleClicked

        Dim obColorbox As frmColorDialog
        Dim tagda As ShapeTagData
        Try
            ' NodeType is set earlier by the link-click or node-select handler. Types 0 to 2,
            ' covering links, containers and shape nodes without tag data, open the color dialog
            ' at the mouse position; type 3 opens the tag-data editor, and its result becomes the
            ' node's text.
            Select Case NodeType
                Case 0 To 2
                    obColorbox = New frmColorDialog(TmpNode, NodeType, Diagram1)
                    ' Converts the mouse position from document to view-client coordinates and
                    ' uses it to place the dialog.
                    obColorbox.Top = DiagramView1.DocToClient(New Point(CInt(e.MousePosition.X), CInt(e.MousePosition.Y))).Y
                    obColorbox.Left = DiagramView1.DocToClient(New Point(CInt(e.MousePosition.X), CInt(e.MousePosition.Y))).X
                    obColorbox.ShowDialog()
                    obColorbox.Dispose()

                Case 3
                    tagda = CType(TmpNode.tag, ShapeTagData)
                    TmpNode.text = tagda.Edit_Attributes()
            End Select

        Catch
        End Try


    End Sub

    Private Sub Diagram1_NodeSelected(ByVal sender As Object, ByVal e As MindFusion.Diagramming.NodeEventArgs) Handles Diagram1.NodeSelected
        Node_Selected = True

        ' The type is recognized by its name inside ToString; IndexOf must be greater than 0, so a
        ' match has to come after a namespace prefix.
        If e.Node.ToString.IndexOf("ContainerNode") > 0 Then
            TmpNode = e.Node
            NodeType = 1
            ' The bitwise Not of Rotate enables every handle bit except rotation.
            e.Node.EnabledHandles = Not AdjustmentHandles.Rotate
        End If

        If e.Node.ToString.IndexOf("ShapeNode") > 0 Then
            TmpNode = e.Node
            Try
                ' Reads the shape id late-bound; an exception here, or a Tag that is not
                ' ShapeTagData making the cast fail, falls through to type 2.
                Dim t As String = TmpNode.shape.id

                Dim ta As ShapeTagData
                ta = CType(TmpNode.tag, ShapeTagData)
                ' A shape node with tag data is type 3 and opens the attribute editor; one without
                ' tag data is type 2.
                If TmpNode.tag Is Nothing Then
                    NodeType = 2
                Else
                    NodeType = 3
                End If
            Catch ex As Exception
                NodeType = 2
            End Try
        End If

    End Sub

    Private Sub DiagramView1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DiagramView1.MouseMove
        ' Keeps the last mouse position, in view-client coordinates, in selectPoint.
        selectPoint.X = e.X
        selectPoint.Y = e.Y
    End Sub


    ' Parameter nodetype
    ' ---------------------
    ' 0 = Link
    ' 1 = Container
    ' 2 = ShapeNode ohne Text
    ' 3 = ShapeNode mit Text


    Private Sub EigenschaftenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles EigenschaftenToolStripMenuItem.Click

        Dim obColorbox As frmColorDialog
        Dim tagda As ShapeTagData
        Try
            ' Uses the same dispatch on NodeType as the double-click handler, but the dialog opens
            ' without a set position and errors are shown in a message box.
            Select Case NodeType
                Case 0 To 2
                    obColorbox = New frmColorDialog(TmpNode, NodeType, Diagram1)
                    obColorbox.ShowDialog()
                    obColorbox.Dispose()
                Case 3
                    tagda = CType(TmpNode.tag, ShapeTagData)
                    TmpNode.text = tagda.Edit_Attributes()
            End Select

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub InDenHintergrundToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InDenHintergrundToolStripMenuItem.Click
        ' Both z-order commands act on whatever TmpNode last recorded.
        TmpNode.zbottom()
    End Sub

    Private Sub InDenVordergrundToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InDenVordergrundToolStripMenuItem.Click

        TmpNode.ztop()
    End Sub

    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        ' Clears the selection before saving; Save_All then clears the selected nodes and links
        ' once more itself.
        Diagram1.Selection.Clear()
        Diagram1.Selection.Nodes.Clear()
        Save_All()
    End Sub

#Region "Funktionen"

    ''' <summary>
    ''' Saves in a fixed order: the XML file is written and passed with ApplikationNr to
    ''' Save_Architekturfile, the JPEG is rendered and written, the database rows are stored, and
    ''' then the image file is handed on. Dirty is reset only when every step completes, because any
    ''' exception leaves the method first.
    ''' </summary>
    Private Sub Save_All()
        Dim xi As System.Drawing.Image
        Dim aus As String
        Diagram1.Selection.Nodes.Clear()
        Diagram1.Selection.Links.Clear()

        Diagram1.SaveToFile(TempFilePath & "Architekturfile.xml")
        Save_Architekturfile(ApplikationNr, TempFilePath & "Architekturfile.xml")

        ' Bild speichern
        ' Scales the background size down by 3.79. For example, a width of 3790 gives a 1000 px
        ' wide image.
        Dim rW As Integer = CInt(Diagram1.BackgroundImage.Width / 3.79)
        Dim rH As Integer = CInt(Diagram1.BackgroundImage.Height / 3.79)

        ' The capture rectangle starts at (1,1) and uses the scaled background size.
        xi = Diagram1.CreateImage(New System.Drawing.Rectangle(1, 1, rW, rH), 100)
        aus = TempFilePath & "Architekturfile.jpg"

        ' Each save overwrites the same JPEG in the temp folder.
        xi.Save(aus, System.Drawing.Imaging.ImageFormat.Jpeg)
        xi.Dispose()
        Save_Data()
        Save_ImageFile(ApplikationNr, TempFilePath & "Architekturfile.jpg")
        Diagram1.Dirty = False
    End Sub

    ''' <summary>
    ''' Replaces all object rows for the current ImageNo and ApplikationNr: it loads them, marks
    ''' each one deleted, adds one new row per tagged shape node, and a single Update at the end
    ''' sends both the deletes and the inserts through the command builder's generated commands.
    ''' </summary>
    Private Sub Save_Data()

        Dim connection As New System.Data.SqlClient.SqlConnection()
        Dim dataAdapter As New System.Data.SqlClient.SqlDataAdapter("select * from ApplikationArchitekturObject where imageno=@imageno and applikationnr = @applikationnr", connection)
        dataAdapter.SelectCommand.Parameters.AddWithValue("@imageno", ImageNo)
        dataAdapter.SelectCommand.Parameters.AddWithValue("@applikationnr", ApplikationNr)

        Dim commandBuilder As New System.Data.SqlClient.SqlCommandBuilder(dataAdapter)
        Dim ds As New DataSet
        Dim aNewRow As DataRow

        Dim ta As ShapeTagData
        connection.ConnectionString = ConnectionString

        connection.Open()
        dataAdapter.Fill(ds, "ArcObject")
        ' Delete on loaded rows only marks them as Deleted without removing them, so this loop
        ' over Rows can finish.
        For Each aNewRow In ds.Tables(0).Rows
            aNewRow.Delete()
        Next
        For w As Integer = 0 To Diagram1.Nodes.Count - 1
            If Diagram1.Nodes(w).ToString.IndexOf("ShapeNode") > 0 Then
                Try
                    ' A node without ShapeTagData throws here and is skipped by the catch; the
                    ' error of a node with data is shown. The other nodes are still saved.
                    ta = CType(Diagram1.Nodes(w).Tag, ShapeTagData)
                    aNewRow = ds.Tables(0).NewRow()
                    aNewRow("Applikationnr") = ApplikationNr
                    aNewRow("Guid") = ta.Guid
                    aNewRow("Name") = ta.Name
                    aNewRow("Description") = ta.Description
                    aNewRow("Erstellt_am") = Now()
                    aNewRow("Mutiert_am") = Now()
                    aNewRow("ImageNo") = ImageNo
                    aNewRow("Mutierer") = Mitarbeiternr
                    ds.Tables(0).Rows.Add(aNewRow)
                    ' The related tables are written right away, each through its own connection,
                    ' before the main Update below runs.
                    save_db(ta.DB, ta.Guid)
                    save_appl(ta.Appl, ta.Guid)
                    save_Virt(ta.Virt, ta.Guid)
                    save_SST(ta.SST, ta.Guid)
                Catch ex As Exception
                    If TypeOf Diagram1.Nodes(w).Tag Is ShapeTagData Then MsgBox(ex.Message)
                End Try


            End If
        Next

        ' The data set is named at fill time; Update sends every pending change in it.
        dataAdapter.Update(ds, "ArcObject")
        ds = Nothing
        dataAdapter = Nothing
        connection.Close()
        connection = Nothing
    End Sub

    ''' <summary>
    ''' Replaces all rows for one guid with one row per row of data, copying DBName to Datenbank and
    ''' Description to Beschreibung. AcceptChanges runs first, so rows marked deleted in data are
    ''' dropped and not copied.
    ''' </summary>
    Private Sub save_db(ByRef data As DataTable, ByVal guid As String)
        Dim connection As New System.Data.SqlClient.SqlConnection()

        data.AcceptChanges()

        Dim dataAdapter As New System.Data.SqlClient.SqlDataAdapter("select * from ApplikationArchitekturObjectdb where guid = @guid", connection)
        ' A Nothing guid is sent as DBNull; under SQL's usual null comparison, "guid = NULL"
        ' matches no rows, so no old rows load or get deleted.
        dataAdapter.SelectCommand.Parameters.AddWithValue("@guid", If(guid, CObj(DBNull.Value)))

        Dim commandBuilder As New System.Data.SqlClient.SqlCommandBuilder(dataAdapter)
        Dim ds As New DataSet
        Dim aNewRow As DataRow
        Dim aTempRow As DataRow

        connection.ConnectionString = ConnectionString
        connection.Open()

        dataAdapter.Fill(ds, "ArcObjectdb")
        ' Old rows are only marked deleted here; the Update sends their deletes together with the
        ' new inserts.
        For Each aNewRow In ds.Tables(0).Rows
            aNewRow.Delete()
        Next

        For Each aTempRow In data.Rows
            aNewRow = ds.Tables(0).NewRow()
            aNewRow("Guid") = guid
            aNewRow("Datenbank") = aTempRow("DBName")
            aNewRow("Beschreibung") = aTempRow("Description")
            ds.Tables(0).Rows.Add(aNewRow)
        Next
        ' DataSet table lookup ignores case when only one name matches, so this resolves to the
        ' table filled above.
        dataAdapter.Update(ds, "Arcobjectdb")

        ds = Nothing
        dataAdapter = Nothing
        connection.Close()
        connection = Nothing
    End Sub
#End Region
End Class
