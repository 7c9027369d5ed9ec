<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDescription
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtName = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblGuid = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtDescription = New System.Windows.Forms.TextBox
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.c1db = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.c1appl = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.c1virt = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.C1SSt = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnAbbruch = New System.Windows.Forms.Button
        Me.TabControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "Name"
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(90, 9)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(420, 20)
        Me.txtName.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 38)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "Guid"
        '
        'lblGuid
        '
        Me.lblGuid.AutoSize = True
        Me.lblGuid.Location = New System.Drawing.Point(90, 38)
        Me.lblGuid.Name = "lblGuid"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(9, 62)
        Me.Label3.Name = "Label3"
        Me.Label3.Text = "Beschreibung"
        '
        'txtDescription
        '
        Me.txtDescription.Location = New System.Drawing.Point(90, 59)
        Me.txtDescription.Multiline = True
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(420, 60)
        Me.txtDescription.TabIndex = 1
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Location = New System.Drawing.Point(9, 130)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.Size = New System.Drawing.Size(501, 250)
        Me.TabControl1.TabIndex = 2
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.c1db)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Text = "Datenbanken"
        '
        'c1db
        '
        Me.c1db.Dock = System.Windows.Forms.DockStyle.Fill
        Me.c1db.Name = "c1db"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.c1appl)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Text = "Applikationen"
        '
        'c1appl
        '
        Me.c1appl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.c1appl.Name = "c1appl"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.c1virt)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Text = "Virtualisierung"
        '
        'c1virt
        '
        Me.c1virt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.c1virt.Name = "c1virt"
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.C1SSt)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Text = "Schnittstellen"
        '
        'C1SSt
        '
        Me.C1SSt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1SSt.Name = "C1SSt"
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(9, 390)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnAbbruch
        '
        Me.btnAbbruch.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAbbruch.Location = New System.Drawing.Point(103, 390)
        Me.btnAbbruch.Name = "btnAbbruch"
        Me.btnAbbruch.Size = New System.Drawing.Size(75, 23)
        Me.btnAbbruch.TabIndex = 4
        Me.btnAbbruch.Text = "&Abbrechen"
        Me.btnAbbruch.UseVisualStyleBackColor = True
        '
        'frmDescription
        '
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnAbbruch
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(522, 422)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblGuid)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtDescription)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnAbbruch)
        Me.Name = "frmDescription"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Objekt-Eigenschaften"
        Me.TabControl1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblGuid As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents c1db As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents c1appl As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents c1virt As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents C1SSt As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnAbbruch As System.Windows.Forms.Button
End Class
