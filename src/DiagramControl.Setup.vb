' Hosts a diagram editor in a user control, with a tree of objects to drag onto the diagram and a
' toolbar. Init_Diagram fills the tree, connectors, shape list and background once the control
' exists. Setting ApplikationNr afterwards resets the toolbar, loads the diagram file for that
' number and then calls Load_Data. Pressing the mouse on the tree selects the node under the
' cursor, and ItemDrag then starts a drag from that selection.
Imports C1.Win.C1Command
Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Imports MindFusion.Diagramming
Imports MindFusion.Diagramming.Layout
Imports MindFusion.Diagramming.Export
Imports MindFusion.Diagramming.WinForms
Imports System.Drawing
Imports System.Drawing.SystemIcons
Imports System.Drawing.Design
Imports DiagramControl.QUAVAREL.VV.Languages
Imports DiagramControl.QUAVAREL.VV.DB
Imports DiagramControl.QUAVAREL.Common
Imports DiagramControl.QUAVAREL.Common.Forms
Imports DiagramControl.QUAVAREL.VV.Shared.CustomPropertyDialog
Imports C1.Win.C1TrueDBGrid
Imports DiagramControl.My.Resources

Partial Public Class DiagramControl
    Inherits System.Windows.Forms.UserControl


    Public Property ApplikationNr() As Integer
        Get
            Return m_applikationnr
        End Get
        Set(ByVal Value As Integer)
            m_applikationnr = Value

            Try
                ' Each item's Checked is set late-bound, so items without that member throw and
                ' are skipped by the inner catch before two buttons are checked again.
                Me.ImageNo = 1
                For Each myitem As Object In ToolStrip1.Items
                    Try
                        myitem.checked = False
                    Catch exp As Exception
                    End Try
                Next
                Me.ToolStripButton9.Checked = True
                Me.ToolStripButton8.Checked = True

                ' The file is loaded before Load_Data runs. Any exception here skips all later
                ' steps without notice.
                Me.Diagram1.LoadFromFile(Me.Get_Architekturfile(m_applikationnr, ""))
                Me.Load_Data()


                ' Cleared after loading, so the load itself does not mark the diagram as changed.
                Diagram1.Dirty = False


                ' Links drawn from now on get no arrowhead.
                Diagram1.LinkHeadShape = ArrowHead.None

            Catch exp As Exception
            End Try
        End Set
    End Property
    Public Property Mitarbeiternr() As Integer
        Get
            Return m_Mitarbeiternr
        End Get
        Set(ByVal Value As Integer)
            m_mitarbeiternr = Value
        End Set
    End Property

    Public Property Applicationdb() As clsApplication
        Get
            Return m_Applicationdb
        End Get
        Set(ByVal Value As clsApplication)
            m_Applicationdb = Value
        End Set
    End Property

    Public Property ConnectionString() As String
        Get
            Return m_connectionstring
        End Get
        Set(ByVal Value As String)
            m_connectionstring = Value
        End Set
    End Property

    Public Property TempFilePath() As String
        Get
            Return m_TempFilepath
        End Get
        Set(ByVal Value As String)
            m_TempFilepath = Value
        End Set
    End Property


    Public Property FormReadOnly() As Boolean
        Get
            Return M_FormReadOnly
        End Get
        Set(ByVal Value As Boolean)


            M_FormReadOnly = Value
            ' Setting False later does not enable the button again.
            If M_FormReadOnly Then
                Me.ToolStripButton1.Enabled = False
            End If
        End Set
    End Property


    Dim icons As New IconHelper
    Public Node_Selected As Boolean = False
    ''' <summary>
    ''' Reset to 1 each time ApplikationNr is set.
    ''' </summary>
    Dim ImageNo As Integer = 1

    ''' <summary>
    ''' Holds the last mouse-down position on the tree and is reused on each press.
    ''' </summary>
    Dim selectPoint As New System.Drawing.Point

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        Diagram1.Dirty = False

    End Sub


    ''' <summary>
    ''' Errors in the tree and shape steps are ignored, but EndUpdate still runs. After that the
    ''' diagram is emptied and the background is reloaded.
    ''' </summary>
    Public Sub Init_Diagram()

        TreeObjekte.BeginUpdate()
        Try
            Try
                ' The tree is filled only while empty, so repeated calls do not duplicate nodes.
                If TreeObjekte.Nodes.Count = 0 Then
                    icons.Load_Treeview(Me.TreeObjekte, Me.ImageList1, Me.ImageList2)

                End If


            Catch ex As Exception
            End Try
            Me.Load_Connectors()

            ' Load shapes into shape list box.
            Dim [lib] As New ShapeLibrary
            [lib].LoadFromXml(GetAppPath() & "stdsymbols.shl")
            ShapeListBox1.Shapes = [lib].Shapes

            Me.DiagramView1.Width = Me.Diagram1.BackgroundImage.Width
            Me.DiagramView1.Height = Me.Diagram1.BackgroundImage.Height

            TreeObjekte.ExpandAll()

            ' With an empty tree this throws, and the catch skips to EndUpdate.
            TreeObjekte.SelectedNode = TreeObjekte.Nodes(0)
        Catch ex As Exception
        End Try

        TreeObjekte.EndUpdate()

        Diagram1.Nodes.Clear()
        Diagram1.Links.Clear()
        Try
            Me.icons.Background_Images(Me.ToolStripComboBox1)
            Diagram1.BackgroundImage = Me.icons.Load_Backgroundimage("Background_Image2.png")
        Catch ex As Exception
        End Try
        Diagram1.Dirty = False


    End Sub

    Private Sub treeobjekte_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles TreeObjekte.ItemDrag

        ' Only nodes with a non-empty Tag can be dragged. The check uses SelectedNode, which
        ' MouseDown has already set to the pressed node.
        If TreeObjekte.SelectedNode.Tag IsNot DBNull.Value AndAlso TreeObjekte.SelectedNode.Tag <> "" Then
            ' The drag data is the node's ToString text, for example "TreeNode: " followed by its
            ' label, not its Tag.
            Dim items As String = e.Item.ToString()
            DoDragDrop(items, DragDropEffects.Move Or DragDropEffects.Copy)
        End If

    End Sub

    Private Sub TreeObjekte_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeObjekte.MouseDown

        Try
            Me.selectPoint.Y = e.Y
            Me.selectPoint.X = e.X
            ' Clicking empty space gives Nothing, which clears the selection.
            TreeObjekte.SelectedNode = TreeObjekte.GetNodeAt(Me.selectPoint)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub


End Class
