' Handles the diagram control's formatting and editing commands: node fonts, text and image
' alignment, arrow-key nudging, clipboard copy and paste, context-menu state, edge alignment of a
' multi-node selection, pasting a bitmap as a new node, and switching to the do-nothing mouse
' behavior. Single-node actions act on TmpNode, a node reference shared with the rest of the
' class. Multi-node actions walk Diagram1.Selection.Nodes instead. Several menu items call the
' toolbar handlers, so both share one code path. Many handlers wrap their work in empty Catch
' blocks, so a failing step leaves the diagram unchanged without any message.
Imports System.ComponentModel
Imports MindFusion.Diagramming
Imports MindFusion.Drawing

Partial Public Class DiagramControl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Pairs an ArrowHead with a display name; both are set once in the constructor and exposed
    ''' read-only.
    ''' </summary>
    Private Class Connector
        Private _head As ArrowHead
        Private _name As String
        Public Sub New(ByVal head As ArrowHead, ByVal name As String)
            _head = head
            _name = name
        End Sub
        Public ReadOnly Property Head() As ArrowHead
            Get
                Return _head
            End Get
        End Property

        Public ReadOnly Property Name() As String
            Get
                Return _name
            End Get
        End Property

    End Class

    ''' <summary>
    ''' With fewer than two selected nodes only TmpNode is edited according to NodeType; otherwise
    ''' every selected node gets the font, unless the dialog is cancelled.
    ''' </summary>
    Private Sub ToolStripButton13_Click(ByVal sender As System.Object, _
     ByVal e As System.EventArgs) Handles ToolStripButton13.Click
        ' Each of cases 0 to 3 loads the dialog with the node's current font and then writes the
        ' dialog's values back without checking the dialog result. After Cancel the dialog still
        ' holds the loaded values, so the node stays as it was. A NodeType outside 0 to 3 does
        ' nothing.
        If Diagram1.Selection.Nodes.Count < 2 Then
            Select Case NodeType
                Case 0
                    Dim n As DiagramLink
                    n = TmpNode
                    FontDialog1.Font = n.Font
                    FontDialog1.Color = n.TextColor
                    ' ShowColor stays set on the shared dialog between calls, so each case sets it.
                    FontDialog1.ShowColor = True
                    FontDialog1.ShowDialog()
                    n.Font = FontDialog1.Font
                    n.TextColor = FontDialog1.Color

                ' Only the font is written back here; the dialog's color is not applied to the
                ' node.
                Case 1
                    Dim c As ContainerNode
                    c = TmpNode
                    FontDialog1.Font = c.Font
                    FontDialog1.ShowColor = True
                    FontDialog1.ShowDialog()
                    c.Font = FontDialog1.Font

                Case 2
                    Dim node As ShapeNode
                    node = TmpNode
                    FontDialog1.Font = node.Font
                    FontDialog1.Color = node.TextColor
                    FontDialog1.ShowColor = True
                    FontDialog1.ShowDialog()
                    node.Font = FontDialog1.Font
                    node.TextColor = FontDialog1.Color

                Case 3

                    Dim n As ShapeNode
                    n = TmpNode
                    FontDialog1.Font = n.Font
                    ' The color picker is hidden and only Font is written, so this node's
                    ' TextColor is left as it is.
                    FontDialog1.ShowColor = False
                    FontDialog1.ShowDialog()
                    n.Font = FontDialog1.Font

            End Select
        Else
            ' Unlike the single-node path, Cancel stops here. The dialog is not loaded from any
            ' node, so it opens with whatever font and color it held from its last use.
            If FontDialog1.ShowDialog() <> DialogResult.OK Then Exit Sub
            For Each s As Object In Diagram1.Selection.Nodes
                ' Nodes are late-bound Objects. A node lacking Font or TextColor throws, and the
                ' empty Catch skips to the next node. If Font was set before TextColor failed, the
                ' font change stays.
                Try
                    s.font = FontDialog1.Font
                    s.textcolor = FontDialog1.Color
                Catch ex As Exception
                End Try
            Next
        End If
    End Sub

    ''' <summary>
    ''' Prompts only when the diagram is editable and Diagram1.Dirty is set. Save_All runs only on a
    ''' Yes answer. Dirty is cleared whatever the answer, so the next call does not prompt again
    ''' until the diagram changes.
    ''' </summary>
    Public Function Check_Changes()
        If FormReadOnly Then Exit Function
        If Diagram1.Dirty Then
            Dim frm As New frmMsgBox
            frm.ShowDialog()
            If frm.DialogResult = DialogResult.Yes Then
                Save_All()
            End If

            Diagram1.Dirty = False
        End If
    End Function

    ''' <summary>
    ''' This handler and the next two set TmpNode's horizontal text alignment to Near, Center or
    ''' Far. The Catch ignores the case where TmpNode is Nothing or has no TextFormat.
    ''' </summary>
    Private Sub ToolStripButton14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton14.Click
        Try
            TmpNode.TextFormat.Alignment = StringAlignment.Near
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ToolStripButton15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton15.Click
        Try
            TmpNode.TextFormat.Alignment = StringAlignment.Center
        Catch ex As Exception
        End Try

    End Sub

    Private Sub ToolStripButton16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton16.Click
        Try
            TmpNode.TextFormat.Alignment = StringAlignment.Far
        Catch ex As Exception
        End Try

    End Sub

    Private Sub DiagramView1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DiagramView1.KeyUp
        Try
            Dim p As Point

            ' The position is read before any key is tested. If TmpNode is Nothing this throws,
            ' and the Catch then also skips the copy and paste shortcuts. Point holds integers, so
            ' fractional bounds are rounded before the one-unit step.
            p = New Point(TmpNode.Bounds.Left, TmpNode.bounds.top)
            ' Any Control combination exits here, so Ctrl with an arrow key does not move the
            ' node.
            If e.Control Then
                If e.KeyCode = Keys.C Then
                    DiagramView1.CopyToClipboard(True, True)
                End If
                If e.KeyCode = Keys.V Then
                    DiagramView1.PasteFromClipboard(10, 10)
                End If
                Exit Sub
            End If
            ' Arrow keys nudge TmpNode by one document unit. For example, top-left (40,25) with
            ' Left becomes Move(39,25). Plain C and V also copy and paste, like the Control
            ' shortcuts.
            Select Case e.KeyCode
                Case Keys.Left
                    TmpNode.Move(p.X - 1, p.y)
                Case Keys.Up
                    TmpNode.Move(p.X, p.y - 1)
                Case Keys.Right
                    TmpNode.Move(p.X + 1, p.Y)
                Case Keys.Down
                    TmpNode.Move(p.X, p.Y + 1)
                Case Keys.C
                    DiagramView1.CopyToClipboard(True, True)
                Case Keys.V
                    DiagramView1.PasteFromClipboard(10, 10)
            End Select

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same enabling rule as the Opening handler, so the items also update while the
    ''' pointer moves over an open menu.
    ''' </summary>
    Private Sub ContextMenuStrip1_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ContextMenuStrip1.MouseMove
        If Diagram1.Selection.Nodes.Count > 1 Then
            EigenschaftenToolStripMenuItem.Enabled = False
            AusrichtenToolStripMenuItem.Enabled = True
        Else
            EigenschaftenToolStripMenuItem.Enabled = True
            AusrichtenToolStripMenuItem.Enabled = False
        End If
    End Sub

    Private Sub ContextMenuStrip1_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        ' Eigenschaften is offered for zero or one selected node and Ausrichten only for more than
        ' one.
        If Diagram1.Selection.Nodes.Count > 1 Then
            EigenschaftenToolStripMenuItem.Enabled = False
            AusrichtenToolStripMenuItem.Enabled = True
        Else
            EigenschaftenToolStripMenuItem.Enabled = True
            AusrichtenToolStripMenuItem.Enabled = False
        End If
        ' The image items are shown only when NodeType is 3, so the ImageAlign handlers below are
        ' reached from this menu only in that case.
        If NodeType = 3 Then
            DarstellungToolStripMenuItem.Visible = True
            BildAusrichungToolStripMenuItem.Visible = True
        Else

            DarstellungToolStripMenuItem.Visible = False
            BildAusrichungToolStripMenuItem.Visible = False
        End If
        ' Holding Shift while the menu opens cancels it entirely.
        If My.Computer.Keyboard.ShiftKeyDown Then e.Cancel = True
    End Sub

    ''' <summary>
    ''' The color dialog edits TmpNode. For a multi-node selection, TmpNode's brush and shadow
    ''' settings are then copied to every selected node. The loop variable is typed ShapeNode, so
    ''' any other node kind throws and the message is shown. Nodes already visited keep the copied
    ''' settings.
    ''' </summary>
    Private Sub DarstellungToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DarstellungToolStripMenuItem.Click
        Try
            Dim frm As New frmColorDialog(TmpNode, 2, Diagram1)
            frm.ShowDialog()
            frm.Dispose()
            If Diagram1.Selection.Nodes.Count > 1 Then
                For Each i As MindFusion.Diagramming.ShapeNode In Diagram1.Selection.Nodes
                    i.Brush = TmpNode.brush
                    i.ShadowOffsetX = TmpNode.shadowoffsetx
                    i.ShadowOffsetY = TmpNode.shadowoffsety
                    i.ShadowColor = TmpNode.shadowcolor

                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message)

        End Try
    End Sub

    Private Sub ToolStripButton17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton17.Click
        Dim pointcontrol As Point = DiagramView1.PointToClient(selectPoint)
        Dim pointdoc As PointF = DiagramView1.ClientToDoc(pointcontrol)
        ' The node is added to the diagram before it is configured. Clipboard.GetData returns
        ' Nothing when no bitmap is present, and the node then has no image.
        Dim node As New ShapeNode(Diagram1)
        Diagram1.Nodes.Add(node)
        node.Image = Clipboard.GetData(DataFormats.Bitmap)
        node.ImageAlign = ImageAlign.TopCenter
        ' The tag data's Guid becomes the node's HyperLink and its Name becomes the visible text.
        Dim dat As New ShapeTagData("Pasted Object")
        node.Tag = dat
        node.HyperLink = dat.Guid
        node.Text = dat.Name
        node.Shape = New_ObjectShape()
        node.Brush = New MindFusion.Drawing.SolidBrush(Color.White)
        node.ShadowOffsetX = 0
        node.ShadowOffsetY = 0
        node.ShadowColor = Color.Transparent
        Dim p As Point
        p.X = selectPoint.X - (Me.Left + Navigator.Width)
        p.Y = selectPoint.Y - Me.Top
        Dim docPoint = DiagramView1.ClientToDoc(p)
        ' The node is placed at document position (10,10). The points computed above do not affect
        ' where it goes.
        node.Move(10, 10)
    End Sub

    ''' <summary>
    ''' This handler and the others down to GestrecktToolStripMenuItem set one ImageAlign value on
    ''' TmpNode. None of them catches errors.
    ''' </summary>
    Private Sub AngepasstToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AngepasstToolStripMenuItem.Click

        TmpNode.ImageAlign = ImageAlign.Fit
    End Sub

    Private Sub MitteLinksToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MitteLinksToolStripMenuItem.Click

        TmpNode.ImageAlign = ImageAlign.MiddleLeft
    End Sub

    Private Sub MitteRechtsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MitteRechtsToolStripMenuItem.Click

        TmpNode.ImageAlign = ImageAlign.MiddleRight
    End Sub

    Private Sub ObenLinksToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ObenLinksToolStripMenuItem.Click

        TmpNode.ImageAlign = ImageAlign.TopLeft
    End Sub

    Private Sub ObenRechtsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ObenRechtsToolStripMenuItem.Click
        TmpNode.ImageAlign = ImageAlign.TopRight
    End Sub

    Private Sub ObenZentriertToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ObenZentriertToolStripMenuItem.Click
        TmpNode.ImageAlign = ImageAlign.TopCenter
    End Sub

    Private Sub BottomToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BottomToolStripMenuItem.Click
        TmpNode.ImageAlign = ImageAlign.BottomLeft
    End Sub

    Private Sub UntenRechtsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UntenRechtsToolStripMenuItem.Click
        TmpNode.ImageAlign = ImageAlign.BottomRight
    End Sub

    Private Sub BottomCenterToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BottomCenterToolStripMenuItem.Click
        TmpNode.ImageAlign = ImageAlign.BottomCenter
    End Sub

    Private Sub ZentriertToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZentriertToolStripMenuItem.Click
        TmpNode.ImageAlign = ImageAlign.Center
    End Sub

    Private Sub GestrecktToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GestrecktToolStripMenuItem.Click

        TmpNode.ImageAlign = ImageAlign.Stretch
    End Sub

    Private Sub SchriftartToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SchriftartToolStripMenuItem.Click
        ' Uses the toolbar font handler, so its single-node and multi-node branching applies here
        ' too.
        ToolStripButton13_Click(sender, e)
    End Sub

    Private Sub CopyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToolStripMenuItem.Click
        DiagramView1.CopyToClipboard(True, True)

    End Sub

    Private Sub PasteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasteToolStripMenuItem.Click
        ' The context-menu paste uses offset (0,0), while the keyboard paste uses (10,10).
        DiagramView1.PasteFromClipboard(0, 0)
    End Sub

    ''' <summary>
    ''' Switches to no-action mode like ToolStripButton18.
    ''' </summary>
    Private Sub ToolStripComboBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripComboBox1.Click
        ToolStripButton5.Checked = False
        ToolStripButton6.Checked = False
        ToolStripButton7.Checked = False
        ToolStripButton8.Checked = False
        ToolStripButton18.Checked = True
        DiagramView1.Behavior = Behavior.DoNothing
    End Sub

    Private Sub ObenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ObenToolStripMenuItem.Click
        Try
            Dim nx As Integer
            ' The last node in the selection is the reference. Every node keeps its Left and gets
            ' the reference Top. An empty selection gives index -1, and a non-ShapeNode fails the
            ' loop cast; the Catch absorbs both, leaving earlier moves in place.
            nx = Diagram1.Selection.Nodes(Diagram1.Selection.Nodes.Count - 1).Bounds.Top
            For Each n As ShapeNode In Diagram1.Selection.Nodes
                n.Move(n.Bounds.Left, nx)
            Next
        Catch
        End Try
    End Sub

    Private Sub LinksToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinksToolStripMenuItem1.Click
        Try
            Dim nx As Integer
            ' Left edges are aligned to the last selected node's Left, and each node keeps its
            ' Top.
            nx = Diagram1.Selection.Nodes(Diagram1.Selection.Nodes.Count - 1).Bounds.Left

            For Each n As ShapeNode In Diagram1.Selection.Nodes
                n.Move(nx, n.Bounds.Top)
            Next
        Catch
        End Try
    End Sub

    Private Sub RechtsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RechtsToolStripMenuItem.Click
        Try
            Dim nx As Integer
            ' Right edges are aligned. For example, reference Left 100 and Width 40 give nx 140,
            ' and a node 30 wide moves to Left 110.
            nx = Diagram1.Selection.Nodes(Diagram1.Selection.Nodes.Count - 1).Bounds.Left + Diagram1.Selection.Nodes(Diagram1.Selection.Nodes.Count - 1).Bounds.Width
            For Each n As ShapeNode In Diagram1.Selection.Nodes
                n.Move(nx - n.Bounds.Width, n.Bounds.Top)
            Next
        Catch
        End Try
    End Sub

    Private Sub UntenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UntenToolStripMenuItem.Click
        Try
            Dim ny As Integer
            ' Bottom edges are aligned. For example, reference Top 20 and Height 60 give ny 80,
            ' and a node 25 high moves to Top 55.
            ny = Diagram1.Selection.Nodes(Diagram1.Selection.Nodes.Count - 1).Bounds.Top + Diagram1.Selection.Nodes(Diagram1.Selection.Nodes.Count - 1).Bounds.Height
            For Each n As ShapeNode In Diagram1.Selection.Nodes
                n.Move(n.Bounds.Left, ny - n.Bounds.Height)

            Next
        Catch
        End Try

    End Sub

    Private Sub ToolStripButton18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton18.Click
        ' Clears the other tool buttons and checks this one so that only one mode appears active.
        ' The view's behavior is then set to DoNothing.
        ToolStripButton5.Checked = False
        ToolStripButton6.Checked = False
        ToolStripButton7.Checked = False
        ToolStripButton8.Checked = False
        ToolStripButton18.Checked = True
        DiagramView1.Behavior = Behavior.DoNothing
    End Sub

    Private Sub KeineAktionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KeineAktionToolStripMenuItem.Click
        ' Delegates so the menu item and the toolbar button stay in the same checked state.
        ToolStripButton18_Click(sender, e)
    End Sub


End Class
