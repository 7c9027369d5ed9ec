' Lets the user edit the pen, fill, shadow and text of diagram items. NodeType picks the kind: 0
' for links, 1 for a single item whose text is held in caption, and 2 for shape nodes. Load copies
' values from the one Node passed in into the controls, and two panels preview the fill and shadow
' colours as the pickers change. OK reads the controls back; for types 0 and 2 it writes to every
' item in the diagram's current selection, not just to Node. Text editing is turned off when more
' than one item of that kind is selected.
Imports MindFusion.Drawing
Imports MindFusion.Diagramming

Public Class frmColorDialog
    ''' <summary>
    ''' Held as Object, so members such as BaseShape, caption and text are bound at run time; a
    ''' member the item lacks only fails when that line runs.
    ''' </summary>
    Dim Node As Object
    ''' <summary>
    ''' 0 means links, 1 means an item with caption, 2 means shape nodes; both Load and OK branch on
    ''' this value.
    ''' </summary>
    Public NodeType As Integer
    Dim d As Diagram
    ''' <summary>
    ''' Node is the item whose values fill the form, and din gives the selection that OK applies to
    ''' for types 0 and 2.
    ''' </summary>
    Public Sub New(ByRef Node As Object, ByVal NodeType As Integer, ByRef din As Diagram)
        MyBase.New()
        InitializeComponent()
        Me.Node = Node
        Me.NodeType = NodeType
        d = din
    End Sub
    ''' <summary>
    ''' Wired to both the form and txtText. Escape closes without applying anything, because only
    ''' btnOK writes back to the diagram.
    ''' </summary>
    Private Sub frmColorDialog_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown, txtText.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub
    Private Sub frmColorDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        rbsingle.Visible = False
        rbdouble.Visible = False
        Label4.Visible = False
        ' With several items selected, one text box would copy the same text onto all of them, so
        ' it is disabled; OK checks txtText.Enabled before writing text. Type 1 always keeps the
        ' text box enabled.
        If NodeType = 2 Then
            If d.Selection.Nodes.Count > 1 Then
                txtText.Enabled = False
            Else
                txtText.Enabled = True
            End If
        Else
            If NodeType = 0 And d.Selection.Links.Count > 1 Then
                txtText.Enabled = False
            Else
                txtText.Enabled = True
            End If
        End If
        Select Case NodeType
            Case 0
                GrpLine.Visible = True
                rbsingle.Visible = True
                rbdouble.Visible = True
                Label4.Visible = True
                ' A link with no base arrowhead shows as single, and any other base shape shows as
                ' double.
                If Node.BaseShape = ArrowHead.None Then
                    rbsingle.Checked = True
                    rbdouble.Checked = False
                Else
                    rbsingle.Checked = False
                    rbdouble.Checked = True
                End If
                ' The width round-trips as text. OK converts ComboBox2.Text back to a number for
                ' the new pen; an entry that is not numeric keeps the width as it was.
                ComboBox2.Text = Node.Pen.width
                ' The link's brush is cast straight to SolidBrush with no fallback, so type 0
                ' expects a solid fill. The gradient option is hidden below for links.
                Dim tbrush As MindFusion.Drawing.SolidBrush = Node.Brush
                ColorPicker4.Color = Node.pen.brush.color
                ColorPicker1.Color = tbrush.Color
                ColorPicker2.Color = Node.Pen.Color
                ColorPicker3.Color = Node.ShadowColor
                cboxGradient.Checked = False
                cboxGradient.Visible = False
                ColorPicker2.Visible = False
                If Node.ShadowOffsetX = 0 Then
                    cboxShadow.Checked = False
                Else
                    cboxShadow.Checked = True
                End If
                txtText.Text = Node.Text
            Case 1
                ' First tries the fill as a gradient; if the cast fails, the Catch reads it as a
                ' solid brush instead. The gradient box is ticked only when the two colours
                ' differ, so a white-to-white gradient loads as a solid fill.
                Try
                    Dim pen As MindFusion.Drawing.Pen = Node.pen
                    ComboBox2.Text = pen.width
                    ColorPicker4.Color = pen.Color

                    Dim tbrush As MindFusion.Drawing.LinearGradientBrush = Node.Brush
                    Dim defaultcolors() As System.Drawing.Color
                    defaultcolors = tbrush.LinearColors
                    ColorPicker1.Color = defaultcolors(0)
                    ColorPicker2.Color = defaultcolors(1)
                    If defaultcolors(0) <> defaultcolors(1) Then
                        cboxGradient.Checked = True
                        ColorPicker2.Visible = True
                    Else
                        cboxGradient.Checked = False
                        ColorPicker2.Visible = False
                    End If
                Catch ex As Exception
                    Dim tbrush As MindFusion.Drawing.SolidBrush = Node.Brush
                    ColorPicker1.Color = tbrush.Color
                    ColorPicker2.Color = tbrush.Color
                    ColorPicker2.Visible = False
                End Try
                ' The shadow counts as on when ShadowOffsetX is non-zero; only X is checked, which
                ' matches OK setting both offsets together.
                If Node.ShadowOffsetX = 0 Then
                    cboxShadow.Checked = False
                    ColorPicker3.Color = Node.shadowcolor
                Else
                    cboxShadow.Checked = True
                    ColorPicker3.Color = Node.shadowcolor
                End If
                txtText.Text = Node.caption

            Case 2
                ' Unlike type 1, the pen is read outside the Try, so a failure reading it is not
                ' caught by the brush fallback.
                Dim pen As MindFusion.Drawing.Pen = Node.pen
                ComboBox2.Text = pen.width
                ColorPicker4.Color = pen.Color
                Try
                    Dim tbrush As MindFusion.Drawing.LinearGradientBrush = Node.Brush
                    Dim defaultcolors() As System.Drawing.Color
                    defaultcolors = tbrush.LinearColors
                    ColorPicker1.Color = defaultcolors(0)
                    ColorPicker2.Color = defaultcolors(1)
                    If defaultcolors(0) <> defaultcolors(1) Then
                        cboxGradient.Checked = True
                        ColorPicker2.Visible = True
                    Else
                        cboxGradient.Checked = False
                        ColorPicker2.Visible = False
                    End If
                Catch ex As Exception
                    Dim tbrush As MindFusion.Drawing.SolidBrush = Node.Brush
                    ColorPicker1.Color = tbrush.Color
                    ColorPicker2.Color = tbrush.Color
                    ColorPicker2.Visible = False
                End Try
                If Node.ShadowOffsetX = 0 Then
                    cboxShadow.Checked = False
                    ColorPicker3.Color = Node.shadowcolor
                Else
                    cboxShadow.Checked = True
                    ColorPicker3.Color = Node.shadowcolor
                End If
                txtText.Text = Node.text
        End Select
        ' Focusing the text box lets typing go straight into the text, and Panel1.Refresh draws
        ' the first fill preview.
        txtText.Focus()
        txtText.Select()
        Panel1.Refresh()
    End Sub
    Private Sub ColorPicker1_ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ColorPicker1.ColorChanged, ColorPicker2.ColorChanged
        Panel1.Refresh()
        Panel2.Refresh()
    End Sub
    Private Sub cboxGradient_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboxGradient.CheckedChanged
        If cboxGradient.Checked Then
            ColorPicker2.Visible = True
        Else
            ColorPicker2.Visible = False
        End If
        Panel1.Refresh()
    End Sub
    ''' <summary>
    ''' Gradient preview uses a 2-degree angle, while OK builds the real gradient at 30 degrees, so
    ''' the preview is only an approximation. If the brush constructor throws, for example when the
    ''' panel has zero size, the empty Catch skips drawing and Finally still disposes whatever was
    ''' created.
    ''' </summary>
    Private Sub Panel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint
        If cboxGradient.Checked Then
            Dim lgbrush As System.Drawing.Drawing2D.LinearGradientBrush
            Try
                lgbrush = New System.Drawing.Drawing2D.LinearGradientBrush(Panel1.ClientRectangle, ColorPicker1.Color, ColorPicker2.Color, 2, True)
                e.Graphics.FillRectangle(lgbrush, Panel1.ClientRectangle)
            Catch
            Finally
                If Not (lgbrush Is Nothing) Then
                    lgbrush.Dispose()
                End If
            End Try
        Else
            ' A solid preview is shown by setting BackColor rather than by painting.
            Panel1.BackColor = ColorPicker1.Color
        End If
    End Sub
    Private Sub Panel2_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel2.Paint
        ' Panel2 shows the shadow colour from ColorPicker3.
        Panel2.BackColor = ColorPicker3.Color
    End Sub
    ''' <summary>
    ''' Values are read from the controls at click time. Nothing here closes the form.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Select Case NodeType
            Case 0
                'Change Link
                Dim a As Object
                ' Every selected link gets the same pen, fill, arrow base and shadow, whichever
                ' link was passed in as Node.
                For Each a In d.Selection.Links
                    ' The pen width is converted from ComboBox2.Text here. Text that cannot be
                    ' converted keeps the link's width.
                    a.Pen = New MindFusion.Drawing.Pen(New MindFusion.Drawing.SolidBrush(Me.ColorPicker4.Color), If(IsNumeric(ComboBox2.Text), ComboBox2.Text, a.Pen.Width))
                    a.Brush = New MindFusion.Drawing.SolidBrush(Me.ColorPicker1.Color)
                    ' The head pen shares the fill brush, so the arrowheads take the fill colour.
                    a.HeadPen.Brush = a.Brush
                    If txtText.Enabled = True Then
                        a.Text = txtText.Text
                    End If
                    If rbsingle.Checked Then
                        a.baseshape = ArrowHead.None
                    Else
                        ' Double takes its base shape from Node's head shape and applies it to
                        ' every selected link.
                        a.baseshape = Node.headshape
                    End If
                    ' Shadow off means zero offsets and a transparent colour; on means a 1,1
                    ' offset. Load reads ShadowOffsetX back, so this setting round-trips.
                    If cboxShadow.Checked = False Then
                        a.ShadowOffsetX = 0
                        a.ShadowOffsetY = 0
                        a.ShadowColor = Color.Transparent
                    Else
                        a.ShadowColor = ColorPicker3.Color
                        a.ShadowOffsetX = 1
                        a.ShadowOffsetY = 1
                    End If
                Next
            ' Type 1 changes only Node itself and ignores the selection. It writes the text to
            ' caption, which matches what Load read.
            Case 1
                Node.Pen = New MindFusion.Drawing.Pen(New MindFusion.Drawing.SolidBrush(Me.ColorPicker4.Color), If(IsNumeric(ComboBox2.Text), ComboBox2.Text, Node.Pen.Width))
                If cboxGradient.Checked Then
                    Node.Brush = New MindFusion.Drawing.LinearGradientBrush(ColorPicker1.Color, ColorPicker2.Color, 30)
                Else
                    Node.Brush = New MindFusion.Drawing.SolidBrush(ColorPicker1.Color)
                End If
                If cboxShadow.Checked Then
                    Node.ShadowOffsetX = 1
                    Node.ShadowOffsetY = 1
                    Node.ShadowColor = ColorPicker3.Color
                Else
                    Node.ShadowOffsetX = 0
                    Node.ShadowOffsetY = 0
                    Node.ShadowColor = System.Drawing.Color.Transparent
                End If
                Node.caption = txtText.Text
            Case 2
                Dim a As MindFusion.Diagramming.ShapeNode
                ' The loop variable is typed ShapeNode, so every selected node must be a
                ' ShapeNode; any other node kind raises a cast error at that item.
                For Each a In d.Selection.Nodes
                    a.Pen = New Pen(New SolidBrush(Me.ColorPicker4.Color), If(IsNumeric(ComboBox2.Text), ComboBox2.Text, a.Pen.Width))
                    If cboxGradient.Checked Then
                        a.Brush = New LinearGradientBrush(ColorPicker1.Color, ColorPicker2.Color, 30)
                    Else
                        a.Brush = New SolidBrush(ColorPicker1.Color)
                    End If
                    If cboxShadow.Checked Then
                        a.ShadowOffsetX = 1
                        a.ShadowOffsetY = 1
                        a.ShadowColor = ColorPicker3.Color
                    Else
                        a.ShadowOffsetX = 0
                        a.ShadowOffsetY = 0
                        a.ShadowColor = System.Drawing.Color.Transparent
                    End If
                Next
                ' Text goes only to Node, after the loop, and only when a single node was
                ' selected.
                If txtText.Enabled = True Then
                    Node.text = txtText.Text
                End If
        End Select
    End Sub
    Private Sub ColorPicker3_ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ColorPicker3.ColorChanged
        Panel2.Refresh()
    End Sub
    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged

    End Sub
    ''' <summary>
    ''' Sets the fill colour from ColorDialog1, whether or not the dialog was confirmed.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ColorDialog1.ShowDialog()
        ColorPicker1.Color = ColorDialog1.Color
    End Sub
End Class
