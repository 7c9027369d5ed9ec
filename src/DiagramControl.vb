' Declares the designer-managed half of a Windows Forms user control built around a MindFusion
' diagram editor: a toolbar, a DiagramView with a Diagram, a context menu, save and font dialogs,
' and a tab control holding a tree view, a shape list box and a connector list with a type combo
' box. Every component sits in a Friend WithEvents field, so event handlers can attach through
' Handles clauses and follow the field when it is reassigned. Dispose frees the designer's
' components container before the base control is torn down. The private fields at the end hold
' per-instance state, and one connector array is shared by all instances.
Imports DiagramControl.QUAVAREL.VV.DB
Imports MindFusion.Diagramming
Imports MindFusion.Diagramming.Layout
Imports MindFusion.Diagramming.Export

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class DiagramControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure MyBase.Dispose still runs if disposing the components container
        ' throws, so the control's own window handle and children are always released.
        Try
            ' Managed components are only disposed when disposing is True. On the finalizer path
            ' (False) they may already be finalized. The Nothing check covers a designer that
            ' created no container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Called last so the base UserControl disposes its child controls after the components
            ' owned by this class have been released.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each Friend WithEvents field is visible to the whole assembly. Assigning a new object to it
    ''' detaches Handles-bound handlers from the old instance and attaches them to the new one.
    ''' </summary>
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    ''' <summary>
    ''' DiagramView1 and Diagram1 are held separately: the view is the on-screen control, and the
    ''' Diagram is the model object that holds items.
    ''' </summary>
    Friend WithEvents DiagramView1 As MindFusion.Diagramming.WinForms.DiagramView
    Friend WithEvents Diagram1 As MindFusion.Diagramming.Diagram
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    ''' <summary>
    ''' The context-menu items are German-labelled commands for properties, z-order, copy and paste.
    ''' They are wired through ContextMenuStrip1, not the toolbar.
    ''' </summary>
    Friend WithEvents EigenschaftenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents InDenHintergrundToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InDenVordergrundToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents KopierenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EinfügenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton4 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripComboBox1 As System.Windows.Forms.ToolStripComboBox
    ''' <summary>
    ''' SaveFileDialog1 and FontDialog1 are components, not controls, so the designer's components
    ''' container owns and disposes them.
    ''' </summary>
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton5 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton6 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton7 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ShapesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LinksToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VerbinderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton8 As System.Windows.Forms.ToolStripButton
    Friend WithEvents AuswahlToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton9 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton10 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton11 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton12 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton13 As System.Windows.Forms.ToolStripButton
    Friend WithEvents FontDialog1 As System.Windows.Forms.FontDialog
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton14 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton15 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton16 As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' _hidden is a second Diagram, separate from Diagram1. It is declared WithEvents in the same
    ''' way, so its events can be handled like those of the visible diagram.
    ''' </summary>
    Friend WithEvents _hidden As MindFusion.Diagramming.Diagram
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents C1CommandLink1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents Navigator As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TreeObjekte As System.Windows.Forms.TreeView
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents ShapeListBox1 As MindFusion.Diagramming.WinForms.ShapeListBox
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    ''' <summary>
    ''' The connector list and its type combo box sit on a navigator tab next to the object tree and
    ''' the shape list box.
    ''' </summary>
    Friend WithEvents _connectorList As System.Windows.Forms.ListBox
    Friend WithEvents _connectorTypeCombo As System.Windows.Forms.ComboBox
    Friend WithEvents DarstellungToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton17 As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' The image-alignment submenu items cover the placements offered, from top-left to stretched
    ''' and fitted. Each one is a separate field so it can have its own handler.
    ''' </summary>
    Friend WithEvents BildAusrichungToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BottomCenterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BottomToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UntenRechtsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ZentriertToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AngepasstToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MitteLinksToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MitteRechtsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ObenLinksToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ObenRechtsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ObenZentriertToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GestrecktToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SchriftartToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AusrichtenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ObenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LinksToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RechtsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UntenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton18 As System.Windows.Forms.ToolStripButton
    Friend WithEvents KeineAktionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' A Dim at class level declares a Private instance field. These integers start at 0 and the
    ''' strings start as Nothing until they are assigned.
    ''' </summary>
    Dim m_applikationnr As Integer
    Dim m_mitarbeiternr As Integer
    ''' <summary>
    ''' m_Applicationdb is typed as clsApplication, imported from the DB namespace. It stays Nothing
    ''' until it is assigned.
    ''' </summary>
    Dim m_Applicationdb As clsApplication
    Dim m_connectionstring As String
    Dim m_TempFilepath As String

    ''' <summary>
    ''' M_FormReadOnly defaults to False, so a new control starts out editable unless the flag is
    ''' set.
    ''' </summary>
    Dim M_FormReadOnly As Boolean
    Dim NodeType As Integer
    ''' <summary>
    ''' TmpNode is typed Object, so member access through it is late-bound and is resolved only at
    ''' run time.
    ''' </summary>
    Dim TmpNode As Object

    ''' <summary>
    ''' Because this array is Shared, all DiagramControl instances in the process see the same
    ''' array. It is Nothing until it is first assigned.
    ''' </summary>
    Private Shared _connectors As Connector()

End Class
