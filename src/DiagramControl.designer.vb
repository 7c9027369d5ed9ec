Partial Class DiagramControl
    Inherits System.Windows.Forms.UserControl

    'HINWEIS: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DiagramControl))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.DiagramView1 = New MindFusion.Diagramming.WinForms.DiagramView
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.EigenschaftenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DarstellungToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SchriftartToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AusrichtenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ObenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LinksToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.RechtsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.UntenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.BildAusrichungToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AngepasstToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.GestrecktToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MitteLinksToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MitteRechtsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ObenLinksToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ObenRechtsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ObenZentriertToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.BottomToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.UntenRechtsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.BottomCenterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ZentriertToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.InDenHintergrundToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.InDenVordergrundToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator
        Me.EinfügenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.KopierenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator
        Me.KeineAktionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AuswahlToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ShapesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LinksToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.VerbinderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PasteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Diagram1 = New MindFusion.Diagramming.Diagram
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton4 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButton9 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton10 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton11 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton12 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel
        Me.ToolStripComboBox1 = New System.Windows.Forms.ToolStripComboBox
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton18 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton8 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton5 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton6 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton7 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButton13 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton14 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton15 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton16 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButton17 = New System.Windows.Forms.ToolStripButton
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.FontDialog1 = New System.Windows.Forms.FontDialog
        Me._hidden = New MindFusion.Diagramming.Diagram
        Me.C1CommandLink1 = New C1.Win.C1Command.C1CommandLink
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me._connectorList = New System.Windows.Forms.ListBox
        Me._connectorTypeCombo = New System.Windows.Forms.ComboBox
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.ShapeListBox1 = New MindFusion.Diagramming.WinForms.ShapeListBox
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.TreeObjekte = New System.Windows.Forms.TreeView
        Me.Navigator = New System.Windows.Forms.TabControl
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.Navigator.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Server.ico")
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Owner = Me
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.DiagramView1)
        Me.Panel1.Controls.Add(Me.ToolStrip1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(178, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(815, 423)
        Me.Panel1.TabIndex = 1
        '
        'DiagramView1
        '
        Me.DiagramView1.AllowDrop = True
        Me.DiagramView1.AllowInplaceEdit = True
        Me.DiagramView1.Behavior = MindFusion.Diagramming.Behavior.LinkShapes
        Me.DiagramView1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.DiagramView1.ControlHandlesStyle = MindFusion.Diagramming.HandlesStyle.HatchHandles
        Me.DiagramView1.ControlMouseAction = MindFusion.Diagramming.ControlMouseAction.ForwardEvents
        Me.DiagramView1.DelKeyAction = MindFusion.Diagramming.DelKeyAction.DeleteSelectedItems
        Me.DiagramView1.Diagram = Me.Diagram1
        Me.DiagramView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DiagramView1.Location = New System.Drawing.Point(0, 25)
        Me.DiagramView1.MiddleButtonActions = MindFusion.Diagramming.MouseButtonActions.None
        Me.DiagramView1.ModificationStart = MindFusion.Diagramming.ModificationStart.SelectedOnly
        Me.DiagramView1.Name = "DiagramView1"
        Me.DiagramView1.RightButtonActions = MindFusion.Diagramming.MouseButtonActions.Pan
        Me.DiagramView1.Size = New System.Drawing.Size(815, 398)
        Me.DiagramView1.TabIndex = 1
        Me.DiagramView1.Text = "DiagramView1"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EigenschaftenToolStripMenuItem, Me.DarstellungToolStripMenuItem, Me.SchriftartToolStripMenuItem, Me.AusrichtenToolStripMenuItem, Me.BildAusrichungToolStripMenuItem, Me.ToolStripMenuItem1, Me.InDenHintergrundToolStripMenuItem, Me.InDenVordergrundToolStripMenuItem, Me.ToolStripMenuItem3, Me.EinfügenToolStripMenuItem, Me.KopierenToolStripMenuItem, Me.ToolStripMenuItem2, Me.KeineAktionToolStripMenuItem, Me.AuswahlToolStripMenuItem, Me.ShapesToolStripMenuItem, Me.LinksToolStripMenuItem, Me.VerbinderToolStripMenuItem, Me.ToolStripMenuItem4, Me.CopyToolStripMenuItem, Me.PasteToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(178, 380)
        '
        'EigenschaftenToolStripMenuItem
        '
        Me.EigenschaftenToolStripMenuItem.Name = "EigenschaftenToolStripMenuItem"
        Me.EigenschaftenToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.EigenschaftenToolStripMenuItem.Text = "&Eigenschaften"
        '
        'DarstellungToolStripMenuItem
        '
        Me.DarstellungToolStripMenuItem.Name = "DarstellungToolStripMenuItem"
        Me.DarstellungToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.DarstellungToolStripMenuItem.Text = "&Darstellung"
        '
        'SchriftartToolStripMenuItem
        '
        Me.SchriftartToolStripMenuItem.Name = "SchriftartToolStripMenuItem"
        Me.SchriftartToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.SchriftartToolStripMenuItem.Text = "Schriftart"
        '
        'AusrichtenToolStripMenuItem
        '
        Me.AusrichtenToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ObenToolStripMenuItem, Me.LinksToolStripMenuItem1, Me.RechtsToolStripMenuItem, Me.UntenToolStripMenuItem})
        Me.AusrichtenToolStripMenuItem.Name = "AusrichtenToolStripMenuItem"
        Me.AusrichtenToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.AusrichtenToolStripMenuItem.Text = "Objekt-Ausrichten"
        '
        'ObenToolStripMenuItem
        '
        Me.ObenToolStripMenuItem.Name = "ObenToolStripMenuItem"
        Me.ObenToolStripMenuItem.Size = New System.Drawing.Size(109, 22)
        Me.ObenToolStripMenuItem.Text = "Oben"
        '
        'LinksToolStripMenuItem1
        '
        Me.LinksToolStripMenuItem1.Name = "LinksToolStripMenuItem1"
        Me.LinksToolStripMenuItem1.Size = New System.Drawing.Size(109, 22)
        Me.LinksToolStripMenuItem1.Text = "Links"
        '
        'RechtsToolStripMenuItem
        '
        Me.RechtsToolStripMenuItem.Name = "RechtsToolStripMenuItem"
        Me.RechtsToolStripMenuItem.Size = New System.Drawing.Size(109, 22)
        Me.RechtsToolStripMenuItem.Text = "Rechts"
        '
        'UntenToolStripMenuItem
        '
        Me.UntenToolStripMenuItem.Name = "UntenToolStripMenuItem"
        Me.UntenToolStripMenuItem.Size = New System.Drawing.Size(109, 22)
        Me.UntenToolStripMenuItem.Text = "Unten"
        '
        'BildAusrichungToolStripMenuItem
        '
        Me.BildAusrichungToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AngepasstToolStripMenuItem, Me.GestrecktToolStripMenuItem, Me.MitteLinksToolStripMenuItem, Me.MitteRechtsToolStripMenuItem, Me.ObenLinksToolStripMenuItem, Me.ObenRechtsToolStripMenuItem, Me.ObenZentriertToolStripMenuItem, Me.BottomToolStripMenuItem, Me.UntenRechtsToolStripMenuItem, Me.BottomCenterToolStripMenuItem, Me.ZentriertToolStripMenuItem})
        Me.BildAusrichungToolStripMenuItem.Name = "BildAusrichungToolStripMenuItem"
        Me.BildAusrichungToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.BildAusrichungToolStripMenuItem.Text = "Bild-Ausrichung"
        '
        'AngepasstToolStripMenuItem
        '
        Me.AngepasstToolStripMenuItem.Name = "AngepasstToolStripMenuItem"
        Me.AngepasstToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.AngepasstToolStripMenuItem.Text = "Angepasst"
        '
        'GestrecktToolStripMenuItem
        '
        Me.GestrecktToolStripMenuItem.Name = "GestrecktToolStripMenuItem"
        Me.GestrecktToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.GestrecktToolStripMenuItem.Text = "Gestreckt"
        '
        'MitteLinksToolStripMenuItem
        '
        Me.MitteLinksToolStripMenuItem.Name = "MitteLinksToolStripMenuItem"
        Me.MitteLinksToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.MitteLinksToolStripMenuItem.Text = "Mitte links"
        '
        'MitteRechtsToolStripMenuItem
        '
        Me.MitteRechtsToolStripMenuItem.Name = "MitteRechtsToolStripMenuItem"
        Me.MitteRechtsToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.MitteRechtsToolStripMenuItem.Text = "Mitte rechts"
        '
        'ObenLinksToolStripMenuItem
        '
        Me.ObenLinksToolStripMenuItem.Name = "ObenLinksToolStripMenuItem"
        Me.ObenLinksToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.ObenLinksToolStripMenuItem.Text = "Oben links"
        '
        'ObenRechtsToolStripMenuItem
        '
        Me.ObenRechtsToolStripMenuItem.Name = "ObenRechtsToolStripMenuItem"
        Me.ObenRechtsToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.ObenRechtsToolStripMenuItem.Text = "Oben rechts"
        '
        'ObenZentriertToolStripMenuItem
        '
        Me.ObenZentriertToolStripMenuItem.Name = "ObenZentriertToolStripMenuItem"
        Me.ObenZentriertToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.ObenZentriertToolStripMenuItem.Text = "Oben zentriert"
        '
        'BottomToolStripMenuItem
        '
        Me.BottomToolStripMenuItem.Name = "BottomToolStripMenuItem"
        Me.BottomToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.BottomToolStripMenuItem.Text = "Unten links"
        '
        'UntenRechtsToolStripMenuItem
        '
        Me.UntenRechtsToolStripMenuItem.Name = "UntenRechtsToolStripMenuItem"
        Me.UntenRechtsToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.UntenRechtsToolStripMenuItem.Text = "Unten rechts"
        '
        'BottomCenterToolStripMenuItem
        '
        Me.BottomCenterToolStripMenuItem.Name = "BottomCenterToolStripMenuItem"
        Me.BottomCenterToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.BottomCenterToolStripMenuItem.Text = "Unten zentriert"
        '
        'ZentriertToolStripMenuItem
        '
        Me.ZentriertToolStripMenuItem.Name = "ZentriertToolStripMenuItem"
        Me.ZentriertToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.ZentriertToolStripMenuItem.Text = "Zentriert"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(174, 6)
        '
        'InDenHintergrundToolStripMenuItem
        '
        Me.InDenHintergrundToolStripMenuItem.Name = "InDenHintergrundToolStripMenuItem"
        Me.InDenHintergrundToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.InDenHintergrundToolStripMenuItem.Text = "In den Hintergrund"
        '
        'InDenVordergrundToolStripMenuItem
        '
        Me.InDenVordergrundToolStripMenuItem.Name = "InDenVordergrundToolStripMenuItem"
        Me.InDenVordergrundToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.InDenVordergrundToolStripMenuItem.Text = "In den Vordergrund"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(174, 6)
        Me.ToolStripMenuItem3.Visible = False
        '
        'EinfügenToolStripMenuItem
        '
        Me.EinfügenToolStripMenuItem.Name = "EinfügenToolStripMenuItem"
        Me.EinfügenToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.EinfügenToolStripMenuItem.Text = "Einfügen"
        '
        'KopierenToolStripMenuItem
        '
        Me.KopierenToolStripMenuItem.Name = "KopierenToolStripMenuItem"
        Me.KopierenToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.KopierenToolStripMenuItem.Text = "Kopieren"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(174, 6)
        '
        'KeineAktionToolStripMenuItem
        '
        Me.KeineAktionToolStripMenuItem.Image = CType(resources.GetObject("KeineAktionToolStripMenuItem.Image"), System.Drawing.Image)
        Me.KeineAktionToolStripMenuItem.Name = "KeineAktionToolStripMenuItem"
        Me.KeineAktionToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.KeineAktionToolStripMenuItem.Text = "Keine Aktion"
        Me.KeineAktionToolStripMenuItem.Visible = False
        '
        'AuswahlToolStripMenuItem
        '
        Me.AuswahlToolStripMenuItem.Image = CType(resources.GetObject("AuswahlToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AuswahlToolStripMenuItem.Name = "AuswahlToolStripMenuItem"
        Me.AuswahlToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.AuswahlToolStripMenuItem.Text = "Auswahl"
        '
        'ShapesToolStripMenuItem
        '
        Me.ShapesToolStripMenuItem.Image = CType(resources.GetObject("ShapesToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ShapesToolStripMenuItem.Name = "ShapesToolStripMenuItem"
        Me.ShapesToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.ShapesToolStripMenuItem.Text = "Shapes"
        '
        'LinksToolStripMenuItem
        '
        Me.LinksToolStripMenuItem.Image = CType(resources.GetObject("LinksToolStripMenuItem.Image"), System.Drawing.Image)
        Me.LinksToolStripMenuItem.Name = "LinksToolStripMenuItem"
        Me.LinksToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.LinksToolStripMenuItem.Text = "Links"
        '
        'VerbinderToolStripMenuItem
        '
        Me.VerbinderToolStripMenuItem.Image = CType(resources.GetObject("VerbinderToolStripMenuItem.Image"), System.Drawing.Image)
        Me.VerbinderToolStripMenuItem.Name = "VerbinderToolStripMenuItem"
        Me.VerbinderToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.VerbinderToolStripMenuItem.Text = "Container"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(174, 6)
        Me.ToolStripMenuItem4.Visible = False
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.CopyToolStripMenuItem.Text = "Copy"
        Me.CopyToolStripMenuItem.Visible = False
        '
        'PasteToolStripMenuItem
        '
        Me.PasteToolStripMenuItem.Name = "PasteToolStripMenuItem"
        Me.PasteToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.PasteToolStripMenuItem.Text = "Paste"
        Me.PasteToolStripMenuItem.Visible = False
        '
        'Diagram1
        '
        Me.Diagram1.BackgroundImage = CType(resources.GetObject("Diagram1.BackgroundImage"), System.Drawing.Image)
        Me.Diagram1.GridSizeX = 1.0!
        Me.Diagram1.GridSizeY = 1.0!
        Me.Diagram1.ShadowOffsetX = 0.0!
        Me.Diagram1.ShadowOffsetY = 0.0!
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton1, Me.ToolStripButton4, Me.ToolStripSeparator2, Me.ToolStripButton9, Me.ToolStripButton10, Me.ToolStripButton11, Me.ToolStripButton12, Me.ToolStripSeparator5, Me.ToolStripLabel1, Me.ToolStripComboBox1, Me.ToolStripSeparator1, Me.ToolStripButton2, Me.ToolStripButton3, Me.ToolStripButton18, Me.ToolStripButton8, Me.ToolStripButton5, Me.ToolStripButton6, Me.ToolStripButton7, Me.ToolStripSeparator4, Me.ToolStripButton13, Me.ToolStripButton14, Me.ToolStripButton15, Me.ToolStripButton16, Me.ToolStripSeparator3, Me.ToolStripButton17})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(815, 25)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "Shapes"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton1.Text = "Speichern"
        '
        'ToolStripButton4
        '
        Me.ToolStripButton4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton4.Image = CType(resources.GetObject("ToolStripButton4.Image"), System.Drawing.Image)
        Me.ToolStripButton4.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton4.Name = "ToolStripButton4"
        Me.ToolStripButton4.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton4.Text = "Grafik Exportieren"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton9
        '
        Me.ToolStripButton9.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton9.Image = CType(resources.GetObject("ToolStripButton9.Image"), System.Drawing.Image)
        Me.ToolStripButton9.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton9.Name = "ToolStripButton9"
        Me.ToolStripButton9.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton9.Text = "Übersicht"
        '
        'ToolStripButton10
        '
        Me.ToolStripButton10.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton10.Image = CType(resources.GetObject("ToolStripButton10.Image"), System.Drawing.Image)
        Me.ToolStripButton10.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton10.Name = "ToolStripButton10"
        Me.ToolStripButton10.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton10.Text = "Produktion"
        '
        'ToolStripButton11
        '
        Me.ToolStripButton11.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton11.Image = CType(resources.GetObject("ToolStripButton11.Image"), System.Drawing.Image)
        Me.ToolStripButton11.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton11.Name = "ToolStripButton11"
        Me.ToolStripButton11.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton11.Text = "Integration"
        '
        'ToolStripButton12
        '
        Me.ToolStripButton12.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton12.Image = CType(resources.GetObject("ToolStripButton12.Image"), System.Drawing.Image)
        Me.ToolStripButton12.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton12.Name = "ToolStripButton12"
        Me.ToolStripButton12.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton12.Text = "Entwicklung"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(107, 22)
        Me.ToolStripLabel1.Text = "Hintergrund-Bilder"
        '
        'ToolStripComboBox1
        '
        Me.ToolStripComboBox1.Name = "ToolStripComboBox1"
        Me.ToolStripComboBox1.Size = New System.Drawing.Size(121, 25)
        Me.ToolStripComboBox1.Sorted = True
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton2.Image = CType(resources.GetObject("ToolStripButton2.Image"), System.Drawing.Image)
        Me.ToolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton2.Text = "Zoom -"
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton3.Image = CType(resources.GetObject("ToolStripButton3.Image"), System.Drawing.Image)
        Me.ToolStripButton3.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton3.Text = "Zoom +"
        '
        'ToolStripButton18
        '
        Me.ToolStripButton18.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton18.Image = CType(resources.GetObject("ToolStripButton18.Image"), System.Drawing.Image)
        Me.ToolStripButton18.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton18.Name = "ToolStripButton18"
        Me.ToolStripButton18.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton18.Text = "Keine Aktion"
        Me.ToolStripButton18.Visible = False
        '
        'ToolStripButton8
        '
        Me.ToolStripButton8.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton8.Image = CType(resources.GetObject("ToolStripButton8.Image"), System.Drawing.Image)
        Me.ToolStripButton8.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton8.Name = "ToolStripButton8"
        Me.ToolStripButton8.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton8.Text = "Auswahl"
        '
        'ToolStripButton5
        '
        Me.ToolStripButton5.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton5.Image = CType(resources.GetObject("ToolStripButton5.Image"), System.Drawing.Image)
        Me.ToolStripButton5.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton5.Name = "ToolStripButton5"
        Me.ToolStripButton5.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton5.Text = "Shapes"
        '
        'ToolStripButton6
        '
        Me.ToolStripButton6.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton6.Image = CType(resources.GetObject("ToolStripButton6.Image"), System.Drawing.Image)
        Me.ToolStripButton6.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton6.Name = "ToolStripButton6"
        Me.ToolStripButton6.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton6.Text = "Verbinder"
        '
        'ToolStripButton7
        '
        Me.ToolStripButton7.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton7.Image = CType(resources.GetObject("ToolStripButton7.Image"), System.Drawing.Image)
        Me.ToolStripButton7.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton7.Name = "ToolStripButton7"
        Me.ToolStripButton7.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton7.Text = "Container"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton13
        '
        Me.ToolStripButton13.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton13.Image = CType(resources.GetObject("ToolStripButton13.Image"), System.Drawing.Image)
        Me.ToolStripButton13.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton13.Name = "ToolStripButton13"
        Me.ToolStripButton13.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton13.Text = "Schriftart/-Farbe"
        '
        'ToolStripButton14
        '
        Me.ToolStripButton14.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton14.Image = CType(resources.GetObject("ToolStripButton14.Image"), System.Drawing.Image)
        Me.ToolStripButton14.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton14.Name = "ToolStripButton14"
        Me.ToolStripButton14.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton14.Text = "Textausrichtung links"
        '
        'ToolStripButton15
        '
        Me.ToolStripButton15.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton15.Image = CType(resources.GetObject("ToolStripButton15.Image"), System.Drawing.Image)
        Me.ToolStripButton15.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton15.Name = "ToolStripButton15"
        Me.ToolStripButton15.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton15.Text = "Textausrichtung zentriert"
        '
        'ToolStripButton16
        '
        Me.ToolStripButton16.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton16.Image = CType(resources.GetObject("ToolStripButton16.Image"), System.Drawing.Image)
        Me.ToolStripButton16.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton16.Name = "ToolStripButton16"
        Me.ToolStripButton16.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton16.Text = "Textausrichtung rechts"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton17
        '
        Me.ToolStripButton17.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton17.Image = CType(resources.GetObject("ToolStripButton17.Image"), System.Drawing.Image)
        Me.ToolStripButton17.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton17.Name = "ToolStripButton17"
        Me.ToolStripButton17.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton17.Text = "Neues Objekt mit Grafik aus der Zwischenablage"
        '
        'ImageList2
        '
        Me.ImageList2.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageList2.ImageSize = New System.Drawing.Size(48, 48)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        '
        'FontDialog1
        '
        Me.FontDialog1.ShowColor = True
        '
        '_hidden
        '
        Me._hidden.Font = New System.Drawing.Font("Microsoft Sans Serif", 2.9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
        Me._hidden.LinkBaseShapeSize = 12.0!
        Me._hidden.LinkHeadShapeSize = 12.0!
        Me._hidden.LinkIntermediateShapeSize = 12.0!
        Me._hidden.MeasureUnit = System.Drawing.GraphicsUnit.Pixel
        Me._hidden.RoutingOptions.GridSize = 16.0!
        Me._hidden.RoutingOptions.NodeVicinitySize = 48.0!
        Me._hidden.SelectAfterCreate = False
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me._connectorList)
        Me.TabPage3.Controls.Add(Me._connectorTypeCombo)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(170, 397)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Verbinder"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        '_connectorList
        '
        Me._connectorList.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._connectorList.Dock = System.Windows.Forms.DockStyle.Fill
        Me._connectorList.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me._connectorList.Location = New System.Drawing.Point(0, 21)
        Me._connectorList.Name = "_connectorList"
        Me._connectorList.Size = New System.Drawing.Size(170, 376)
        Me._connectorList.TabIndex = 9
        '
        '_connectorTypeCombo
        '
        Me._connectorTypeCombo.Dock = System.Windows.Forms.DockStyle.Top
        Me._connectorTypeCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._connectorTypeCombo.Items.AddRange(New Object() {"Polyline", "Bezier", "Perpendicular"})
        Me._connectorTypeCombo.Location = New System.Drawing.Point(0, 0)
        Me._connectorTypeCombo.Name = "_connectorTypeCombo"
        Me._connectorTypeCombo.Size = New System.Drawing.Size(170, 21)
        Me._connectorTypeCombo.TabIndex = 8
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.ShapeListBox1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(170, 397)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Symbole"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'ShapeListBox1
        '
        Me.ShapeListBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShapeListBox1.FormattingEnabled = True
        Me.ShapeListBox1.Location = New System.Drawing.Point(3, 3)
        Me.ShapeListBox1.Name = "ShapeListBox1"
        Me.ShapeListBox1.Size = New System.Drawing.Size(164, 391)
        Me.ShapeListBox1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.TreeObjekte)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(170, 397)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Objekte"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TreeObjekte
        '
        Me.TreeObjekte.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeObjekte.ImageIndex = 0
        Me.TreeObjekte.ImageList = Me.ImageList1
        Me.TreeObjekte.Location = New System.Drawing.Point(3, 3)
        Me.TreeObjekte.Name = "TreeObjekte"
        Me.TreeObjekte.SelectedImageIndex = 0
        Me.TreeObjekte.Size = New System.Drawing.Size(164, 391)
        Me.TreeObjekte.TabIndex = 1
        Me.TreeObjekte.TabStop = False
        '
        'Navigator
        '
        Me.Navigator.Controls.Add(Me.TabPage1)
        Me.Navigator.Controls.Add(Me.TabPage2)
        Me.Navigator.Controls.Add(Me.TabPage3)
        Me.Navigator.Dock = System.Windows.Forms.DockStyle.Left
        Me.Navigator.Location = New System.Drawing.Point(0, 0)
        Me.Navigator.Name = "Navigator"
        Me.Navigator.SelectedIndex = 0
        Me.Navigator.Size = New System.Drawing.Size(178, 423)
        Me.Navigator.TabIndex = 0
        '
        'DiagramControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Navigator)
        Me.Name = "DiagramControl"
        Me.Size = New System.Drawing.Size(993, 423)
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.Navigator.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
