''' <summary>Loading, saving and switching pages against the database.</summary>
Public Class DatabaseTests

    ''' <summary>
    ''' Drops a tree item named by the text at horizontal position x and the fixed vertical position
    ''' 30. It returns the last node in the diagram, so it relies on each drop appending its node at
    ''' the end of Nodes.
    ''' </summary>
    Private Function Place(ByVal ctl As DiagramControl.DiagramControl, ByVal text As String, ByVal x As Single) As ShapeNode
        TestHost.DropTreeNode(ctl, text, x, 30)
        Return ctl.Diagram1.Nodes(ctl.Diagram1.Nodes.Count - 1)
    End Function

    Private Function Texts(ByVal ctl As DiagramControl.DiagramControl) As String()
        ' Casts every node to ShapeNode to read its text, so a diagram holding any other node type
        ' would throw an InvalidCastException here. The order follows Nodes, which is why tests
        ' can compare whole arrays.
        Return ctl.Diagram1.Nodes.Cast(Of DiagramNode)().Select(Function(n) CType(n, ShapeNode).Text).ToArray()
    End Function

    <Fact>
    Public Sub SaveWritesPageFileJpegObjectsAndTheirTables()
        Dim ctl = TestHost.Open()
        Try
            Dim tag As ShapeTagData = Place(ctl, "Webserver", 30).Tag
            ' The first column of each object-data row is passed as Nothing, and no assertion
            ' reads it back.
            tag.DB.Rows.Add(Nothing, "KundenDB", "Kunden")
            tag.SST.Rows.Add(Nothing, "FTP", "Export", "Datei")
            ctl.ToolStripButton1.PerformClick()
            Assert.False(ctl.Diagram1.Dirty)

            ' Column 1 of the page row holds the diagram file as UTF-8 text, column 2 holds an
            ' image, and column 3 stays DBNull after a plain save.
            Dim page = TestHost.Query("select * from ApplikationArchitektur where applikationnr = @p0", ctl.ApplikationNr).Rows(0)
            Assert.Contains("Webserver", Text.Encoding.UTF8.GetString(CType(page(1), Byte())))
            Dim jpeg As Byte() = page(2)
            ' FF D8 is the JPEG start-of-image marker, so only the image format is checked, not
            ' its content.
            Assert.Equal(New Byte() {&HFF, &HD8}, jpeg.Take(2).ToArray())
            Assert.True(IsDBNull(page(3)))

            Dim objects = TestHost.Query("select * from ApplikationArchitekturObject where applikationnr = @p0", ctl.ApplikationNr)
            Assert.Equal(1, objects.Rows.Count)
            Assert.Equal(tag.Guid, objects.Rows(0)("Guid"))
            Assert.Equal("Webserver", objects.Rows(0)("Name"))
            Assert.Equal(7, objects.Rows(0)("Mutierer"))
            ' ImageNo 1 is the first page. The switching test below queries imageno = 1 for the
            ' objects of that page.
            Assert.Equal(1, objects.Rows(0)("ImageNo"))
            ' The stored database table names its column Datenbank, while the loaded in-memory
            ' table reads the same value from DBName.
            Assert.Equal("KundenDB", TestHost.Query("select * from ApplikationArchitekturObjectdb where guid = @p0", tag.Guid).Rows(0)("Datenbank"))
            Assert.Equal("Datei", TestHost.Query("select * from ApplikationArchitekturObjectSST where guid = @p0", tag.Guid).Rows(0)("SSTType"))

            ' A second save replaces the rows instead of adding to them.
            ctl.ToolStripButton1.PerformClick()
            ' Both counts stay at 1 after the second save, so a save must clear the rows it wrote
            ' earlier before inserting them again.
            Assert.Equal(1, TestHost.Query("select * from ApplikationArchitekturObject where applikationnr = @p0", ctl.ApplikationNr).Rows.Count)
            Assert.Equal(1, TestHost.Query("select * from ApplikationArchitekturObjectdb where guid = @p0", tag.Guid).Rows.Count)

            ' In read-only mode the save button is disabled.
            ctl.FormReadOnly = True
            Assert.False(ctl.ToolStripButton1.Enabled)
        Finally
            TestHost.Close(ctl)
        End Try
    End Sub

    <Fact>
    Public Sub ApplikationNrLoadsPageOneAndJoinsTheObjectDataAgain()
        Dim app = TestHost.NewApplicationNr()
        Dim ctl = TestHost.Open(app)
        ' This shape carries rows in all four object tables, so the reload below can check each
        ' one separately.
        Dim tag As ShapeTagData = Place(ctl, "SQL Server", 30).Tag
        tag.Description = "Kundendaten"
        tag.DB.Rows.Add(Nothing, "KundenDB", "Kunden")
        tag.Appl.Rows.Add(Nothing, "Shop", "Webshop")
        tag.Virt.Rows.Add(Nothing, "VM1", "Host A")
        tag.SST.Rows.Add(Nothing, "FTP", "Export", "Datei")
        ' A shape without object data is saved in the diagram file only.
        ctl.ToolStripButton5.PerformClick()
        ' With ToolStripButton5 active, dragging from (80,30) to (100,45) adds a node whose Tag
        ' stays Nothing.
        TestHost.Drag(ctl, 80, 30, 100, 45)
        ctl.ToolStripButton1.PerformClick()
        TestHost.Close(ctl)

        ctl = TestHost.Open()
        Try
            ' Page 10 and button 5 are checked before loading, so the asserts can show that
            ' setting ApplikationNr resets both to page 9 and button 8.
            ctl.ToolStripButton10.Checked = True
            ctl.ToolStripButton5.Checked = True
            ctl.ApplikationNr = app
            Assert.True(ctl.ToolStripButton9.Checked)
            Assert.True(ctl.ToolStripButton8.Checked)
            Assert.False(ctl.ToolStripButton10.Checked)
            Assert.False(ctl.ToolStripButton5.Checked)
            Assert.False(ctl.Diagram1.Dirty)

            Assert.Equal(2, ctl.Diagram1.Nodes.Count)
            ' The dragged shape comes back without a Tag because it had no object data.
            Assert.Null(ctl.Diagram1.Nodes(1).Tag)
            Assert.Equal("SQL Server", CType(ctl.Diagram1.Nodes(0), ShapeNode).Text)
            Dim loaded As ShapeTagData = ctl.Diagram1.Nodes(0).Tag
            Assert.Equal(tag.Guid, loaded.Guid)
            ' The loaded node's HyperLink carries the same Guid as its tag.
            Assert.Equal(tag.Guid, ctl.Diagram1.Nodes(0).HyperLink)
            Assert.Equal("Kundendaten", loaded.Description)
            Assert.Equal("KundenDB", loaded.DB.Rows(0)("DBName"))
            Assert.Equal("Shop", loaded.Appl.Rows(0)("Applikation"))
            Assert.Equal("Host A", loaded.Virt.Rows(0)("Description"))
            Assert.Equal("Datei", loaded.SST.Rows(0)("SSTType"))

            ' The loaded object's dialog opens on a double-click; a row typed into the grid's new row
            ' and the new name are saved.
            Dim shown As String = Nothing
            ' The answer is registered before the double-click that opens the form, so it runs
            ' while the form is open.
            TestHost.Answer(Of frmDescription)(Sub(f)
                                                    ' The form reads the description and the first Appl
                                                    ' row's column 1, so shown becomes "Kundendaten" &
                                                    ' "Shop".
                                                    shown = f.txtDescription.Text & f.c1appl(1, 0).Value
                                                    f.txtName.Text = "Kunden-DB"
                                                    f.TabControl1.SelectedTab = f.TabPage2
                                                    ' Column 1 of the grid's new row is clicked 5 pixels
                                                    ' inside its display rectangle to make it the
                                                    ' current cell before editing starts.
                                                    Dim grid = f.c1appl, cell = grid.GetCellDisplayRectangle(1, grid.NewRowIndex, False)
                                                    TestHost.Raise(grid, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, cell.X + 5, cell.Y + 5, 0))
                                                    grid.BeginEdit(True)
                                                    grid.EditingControl.Text = "Kasse"
                                                    ' Moves to column 2 of the same row, which the click
                                                    ' made a real row, so the second value lands beside
                                                    ' "Kasse".
                                                    grid.CurrentCell = grid(2, grid.CurrentCell.RowIndex)
                                                    grid.BeginEdit(True)
                                                    grid.EditingControl.Text = "Filialen"
                                                    f.btnOK.PerformClick()
                                                End Sub)
            ' A double-click at (35,35) falls inside the node placed at x=30, y=30.
            TestHost.Click(ctl, 35, 35, 2)
            Assert.Equal("KundendatenShop", shown)
            Assert.Equal("Kunden-DB", CType(ctl.Diagram1.Nodes(0), ShapeNode).Text)
            Assert.Equal("Kunden-DB", loaded.Name)
            ' Skip(1) drops the first column, which was left Nothing, leaving only the two typed
            ' values.
            Assert.Equal("Kasse Filialen", String.Join(" ", loaded.Appl.Rows(1).ItemArray.Skip(1)))
            ctl.ToolStripButton1.PerformClick()
            ' Ordering by applikation makes the two saved rows come back as Kasse before Shop.
            Assert.Equal(New Object() {"Kasse", "Shop"}, TestHost.Query("select applikation from ApplikationArchitekturObjectappl where guid = @p0 order by applikation", tag.Guid).Rows.Cast(Of DataRow).Select(Function(r) r(0)).ToArray())
        Finally
            TestHost.Close(ctl)
        End Try
    End Sub

    <Fact>
    Public Sub ApplicationsAreKeptApart()
        Dim first = TestHost.Open()
        Place(first, "Oracle", 30)
        first.ToolStripButton1.PerformClick()
        Dim second = TestHost.Open()
        Try
            ' A new control starts with an empty diagram, even though another application was just
            ' saved.
            Assert.Empty(second.Diagram1.Nodes)
            Place(second, "Webservice", 30)
            second.ToolStripButton1.PerformClick()
            ' Assigning ApplikationNr its own value reloads the page from the database. The result
            ' shows that the second application's save did not touch the first one's diagram.
            first.ApplikationNr = first.ApplikationNr
            Assert.Equal(New String() {"Oracle"}, Texts(first))
            Assert.Equal(1, TestHost.Query("select * from ApplikationArchitekturObject where applikationnr = @p0", second.ApplikationNr).Rows.Count)
        Finally
            TestHost.Close(first)
            TestHost.Close(second)
        End Try
    End Sub

    <Fact>
    Public Sub SwitchingPagesAsksJaSavesNeinDropsAndLoadsEachPage()
        Dim ctl = TestHost.Open()
        Try
            Place(ctl, "Webserver", 30)
            ' Button1 answers Ja, so leaving page 9 saves Webserver before page 10 opens empty.
            TestHost.Answer(Of frmMsgBox)(Sub(f) f.Button1.PerformClick())
            ctl.ToolStripButton10.PerformClick()
            Assert.True(ctl.ToolStripButton10.Checked)
            Assert.False(ctl.ToolStripButton9.Checked)
            Assert.Empty(ctl.Diagram1.Nodes)

            Place(ctl, "Oracle", 30)
            ctl.ToolStripButton1.PerformClick()
            Place(ctl, "Webservice", 60)
            ' Button2 answers Nein, so the unsaved Webservice on page 10 is dropped, while Oracle
            ' stays because it was saved before.
            TestHost.Answer(Of frmMsgBox)(Sub(f) f.Button2.PerformClick())
            ctl.ToolStripButton9.PerformClick()
            Assert.Equal(New String() {"Webserver"}, Texts(ctl))
            ' Webserver comes back with object data, which shows the Ja answer saved it.
            Assert.NotNull(ctl.Diagram1.Nodes(0).Tag)

            ctl.ToolStripButton10.PerformClick()
            Assert.Equal(New String() {"Oracle"}, Texts(ctl))
            ' Only Webserver is stored under imageno 1. Oracle belongs to page 10 and is not
            ' returned.
            Assert.Equal(New Object() {"Webserver"}, TestHost.Query("select name from ApplikationArchitekturObject where applikationnr = @p0 and imageno = 1", ctl.ApplikationNr).Rows.Cast(Of DataRow).Select(Function(r) r(0)).ToArray())

            ' Read-only: no question, nothing saved.
            ctl.FormReadOnly = True
            Place(ctl, "FTP", 90)
            Dim asked As Boolean = False
            ' Answer returns its timer here, so it can be stopped once it is clear that no box
            ' appeared.
            Dim timer = TestHost.Answer(Of frmMsgBox)(Sub(f)
                                                          asked = True
                                                          f.Button2.PerformClick()
                                                      End Sub)
            ctl.ToolStripButton11.PerformClick()
            ' DoEvents lets any pending answer run before asked is checked.
            Application.DoEvents()
            timer.Stop()
            Assert.False(asked)
            ' The switch still happens in read-only mode; only the question and the save are
            ' skipped.
            Assert.True(ctl.ToolStripButton11.Checked)
            ' FTP was placed only in read-only mode, so no row for it may exist.
            Assert.Equal(0, TestHost.Query("select * from ApplikationArchitekturObject where name = 'FTP' and applikationnr = @p0", ctl.ApplikationNr).Rows.Count)
        Finally
            TestHost.Close(ctl)
        End Try
    End Sub

    <Fact>
    Public Sub DeletedObjectsLoseTheirRowsAtTheNextSave()
        Dim ctl = TestHost.Open()
        Try
            Place(ctl, "Webserver", 30)
            Dim oracle = Place(ctl, "Oracle", 80)
            ctl.ToolStripButton1.PerformClick()
            ' Clearing the selection first means the click selects Oracle alone, so Delete removes
            ' only it.
            ctl.Diagram1.Selection.Clear()
            TestHost.Click(ctl, oracle.Bounds.X + 5, oracle.Bounds.Y + 5)
            TestHost.Key(ctl, Keys.Delete)
            Assert.Equal(New String() {"Webserver"}, Texts(ctl))
            ctl.ToolStripButton1.PerformClick()
            ' After Oracle is deleted, the second save leaves only Webserver's row in the
            ' database.
            Assert.Equal(New Object() {"Webserver"}, TestHost.Query("select name from ApplikationArchitekturObject where applikationnr = @p0", ctl.ApplikationNr).Rows.Cast(Of DataRow).Select(Function(r) r(0)).ToArray())
        Finally
            TestHost.Close(ctl)
        End Try
    End Sub

    <Fact>
    Public Sub PublicFileCallsStoreAndReturnTheFileByteForByte()
        Dim ctl = TestHost.Open()
        Try
            ' VB arrays are declared by upper bound, so data holds 150001 bytes.
            Dim data(150000) As Byte
            Call New Random(3).NextBytes(data)
            Dim source = ctl.TempFilePath & "in.bin"
            IO.File.WriteAllBytes(source, data)
            ' The same source file is written as the architecture file and as the image.
            ctl.Save_Architekturfile(ctl.ApplikationNr, source)
            ctl.Save_ImageFile(ctl.ApplikationNr, source)
            ' Returns the target path it wrote, which the next assert reads back byte for byte.
            Dim target = ctl.Get_Architekturfile(ctl.ApplikationNr, ctl.TempFilePath & "out.bin")
            Assert.Equal(data, IO.File.ReadAllBytes(target))
            ' The assertion expects column 2 to be one byte longer than data after Save_ImageFile.
            Assert.Equal(data.Length + 1, CType(TestHost.Query("select * from ApplikationArchitektur where applikationnr = @p0", ctl.ApplikationNr).Rows(0)(2), Byte()).Length)
            ' An application without a row gives an empty path and hands its connection back: with a
            ' pool of one connection, the next call still gets it.
            ctl.ConnectionString &= ";Max Pool Size=1;Connect Timeout=3"
            Assert.Equal("", ctl.Get_Architekturfile(TestHost.NewApplicationNr()))
            ' The pooled connection was handed back, so this call returns the target path instead
            ' of waiting out the 3-second timeout.
            Assert.Equal(target, ctl.Get_Architekturfile(ctl.ApplikationNr, target))

            ' Check_Changes asks only when the diagram changed; Nein leaves the database alone.
            Place(ctl, "Oracle", 30)
            TestHost.Answer(Of frmMsgBox)(Sub(f) f.Button2.PerformClick())
            ctl.Check_Changes()
            ' Dirty is cleared even though Nein was answered and nothing was written.
            Assert.False(ctl.Diagram1.Dirty)
            Assert.Equal(0, TestHost.Query("select * from ApplikationArchitekturObject where applikationnr = @p0", ctl.ApplikationNr).Rows.Count)
        Finally
            TestHost.Close(ctl)
        End Try
    End Sub
End Class
