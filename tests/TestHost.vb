Imports System.Data.SqlClient
Imports System.Reflection

''' <summary>
''' Hosts the control as the example does, drives its view as a user would, and answers its modal
''' dialogs, so that no test waits for a person.
''' </summary>
Friend Module TestHost
    Private lastApplication As Integer = 100

    Function NewApplicationNr() As Integer
        lastApplication += 1
        Return lastApplication
    End Function

    ''' <summary>A control on a shown form, set up by the host's calls, with application app loaded.</summary>
    Function Open(Optional ByVal app As Integer = 0) As DiagramControl.DiagramControl
        Dim form As New Form With {.Width = 1200, .Height = 750}
        Dim ctl As New DiagramControl.DiagramControl With {.Dock = DockStyle.Fill}
        form.Controls.Add(ctl)
        ctl.ConnectionString = Environment.GetEnvironmentVariable("DIAGRAM_CONNECTION")
        ctl.TempFilePath = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())).FullName & IO.Path.DirectorySeparatorChar
        ctl.Mitarbeiternr = 7
        ctl.Init_Diagram()
        form.Show()
        Application.DoEvents()
        ctl.ApplikationNr = If(app = 0, NewApplicationNr(), app)
        Return ctl
    End Function

    Sub Close(ByVal ctl As DiagramControl.DiagramControl)
        ctl.FindForm().Dispose()
    End Sub

    ''' <summary>Runs answer on the next modal form of type T once it is shown.</summary>
    Function Answer(Of T As Form)(ByVal handler As Action(Of T)) As Timer
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   For Each f As Form In Application.OpenForms
                                       If TypeOf f Is T AndAlso f.Modal AndAlso f.Visible Then
                                           timer.Stop()
                                           handler(DirectCast(f, T))
                                           Exit For
                                       End If
                                   Next
                               End Sub
        timer.Start()
        Return timer
    End Function

    ''' <summary>Drags tree node text onto the view at document point (x, y), as the mouse would.</summary>
    Sub DropTreeNode(ByVal ctl As DiagramControl.DiagramControl, ByVal text As String, ByVal x As Single, ByVal y As Single)
        ctl.Navigator.SelectedIndex = 0
        ctl.TreeObjekte.SelectedNode = FindNode(ctl.TreeObjekte.Nodes, text)
        Dim screen As Point = ctl.DiagramView1.PointToScreen(ctl.DiagramView1.DocToClient(New PointF(x, y)))
        Dim data As New DataObject(DataFormats.Text, ctl.TreeObjekte.SelectedNode.ToString())
        Dim e As New DragEventArgs(data, 0, screen.X, screen.Y, DragDropEffects.Copy Or DragDropEffects.Move, DragDropEffects.None)
        Raise(ctl.DiagramView1, "OnDragEnter", e)
        Raise(ctl.DiagramView1, "OnDragDrop", e)
    End Sub

    Function FindNode(ByVal nodes As TreeNodeCollection, ByVal text As String) As TreeNode
        For Each n As TreeNode In nodes
            If n.Text = text Then Return n
            Dim found As TreeNode = FindNode(n.Nodes, text)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ''' <summary>Calls a control's protected On... method, as the window system does.</summary>
    Sub Raise(ByVal target As Control, ByVal method As String, ByVal e As EventArgs)
        target.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, New Type() {e.GetType()}, Nothing).Invoke(target, New Object() {e})
    End Sub

    ''' <summary>A mouse press and release at document point (x, y) of the view.</summary>
    Sub Click(ByVal ctl As DiagramControl.DiagramControl, ByVal x As Single, ByVal y As Single, Optional ByVal clicks As Integer = 1)
        Dim p As Point = ctl.DiagramView1.DocToClient(New PointF(x, y))
        Raise(ctl.DiagramView1, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, clicks, p.X, p.Y, 0))
        Raise(ctl.DiagramView1, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, clicks, p.X, p.Y, 0))
        If clicks = 2 Then Raise(ctl.DiagramView1, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, p.X, p.Y, 0))
    End Sub

    ''' <summary>A mouse drag with the left button from one document point to another.</summary>
    Sub Drag(ByVal ctl As DiagramControl.DiagramControl, ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
        Dim p1 As Point = ctl.DiagramView1.DocToClient(New PointF(x1, y1))
        Dim p2 As Point = ctl.DiagramView1.DocToClient(New PointF(x2, y2))
        Raise(ctl.DiagramView1, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, p1.X, p1.Y, 0))
        Raise(ctl.DiagramView1, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, (p1.X + p2.X) \ 2, (p1.Y + p2.Y) \ 2, 0))
        Raise(ctl.DiagramView1, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, p2.X, p2.Y, 0))
        Raise(ctl.DiagramView1, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, p2.X, p2.Y, 0))
    End Sub

    ''' <summary>Holds Shift down or lets it go, in the window system's record of the keyboard.</summary>
    Sub Shift(ByVal down As Boolean)
        Dim keyboard = GetType(Form).Assembly.GetType("System.Windows.Forms.XplatUIX11").GetField("Keyboard", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        Dim table As Byte() = keyboard.GetType().GetField("key_state_table", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(keyboard)
        table(Keys.ShiftKey) = If(down, &H80, 0)
    End Sub

    Sub Key(ByVal ctl As DiagramControl.DiagramControl, ByVal keys As Keys)
        Raise(ctl.DiagramView1, "OnKeyDown", New KeyEventArgs(keys))
        Raise(ctl.DiagramView1, "OnKeyUp", New KeyEventArgs(keys))
    End Sub

    ''' <summary>Rows of the database the control writes to.</summary>
    Function Query(ByVal sql As String, ParamArray values As Object()) As DataTable
        Using connection As New SqlConnection(Environment.GetEnvironmentVariable("DIAGRAM_CONNECTION"))
            Dim command As New SqlCommand(sql, connection)
            For i As Integer = 0 To values.Length - 1
                command.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Dim table As New DataTable
            connection.Open()
            table.Load(command.ExecuteReader())
            Return table
        End Using
    End Function
End Module
