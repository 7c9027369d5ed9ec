' Moves architecture diagrams between SQL Server and the MindFusion diagram on this control, and
' handles the toolbar for zoom, editing mode, export and clipboard. A diagram blob is stored per
' application number in ApplikationArchitektur, in a column chosen by ImageNo. Switching image
' runs Check_Changes, sets ImageNo, clears the nodes, writes the stored blob to a file with
' Get_Architekturfile, loads that file, then calls Load_Data to attach database metadata to the
' shapes. The save_ methods write a shape's child rows back by guid. ImageNo is shared state and
' must be set before any Save_, Get_ or Load_Data call, because it picks both the blob column and
' the object rows.
Imports System.IO
Imports System.Data.SqlClient
Imports MindFusion.Diagramming

Partial Public Class DiagramControl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Replaces all rows for this guid in ApplikationArchitekturObjectAppl with the rows of data,
    ''' mapping its Description column to Beschreibung. An empty table returns before the database
    ''' is touched, so the stored rows for the guid are kept.
    ''' </summary>
    Private Sub save_appl(ByRef data As DataTable, ByVal guid As String)
        If data.Rows.Count < 1 Then Exit Sub
        ' Removes the rows the caller marked Deleted and fixes the rest as Unchanged, so the loop
        ' below never reads a deleted row, which would throw. The count check runs first, so a
        ' table holding only deleted rows gets past it and then clears every stored row for the
        ' guid.
        data.AcceptChanges()


        Dim sc As New SqlConnection
        Dim sda As New SqlDataAdapter("select * from ApplikationArchitekturObjectAppl where guid = @guid", sc)
        ' A Nothing guid is sent as an empty string, so the parameter always carries a value.
        sda.SelectCommand.Parameters.AddWithValue("@guid", If(guid, ""))
        ' The command builder is never referenced again, but it must exist so that sda.Update can
        ' derive the DELETE and INSERT statements from the select.
        Dim scb As New SqlCommandBuilder(sda)
        Dim ds As New DataSet()
        sc.ConnectionString = ConnectionString

        sc.Open()
        sda.Fill(ds, "ArcObjectappl")
        ' Delete on these freshly filled, Unchanged rows only marks them Deleted and keeps them in
        ' the collection, so the For Each can go on safely.
        For Each dr As DataRow In ds.Tables(0).Rows
            dr.Delete()
        Next

        ' Each copied row is added in the Added state, so one Update call sends both sets. For
        ' example, two stored rows and three rows in data give two DELETEs and three INSERTs.
        For Each adr As DataRow In data.Rows
            Dim myRow As DataRow = ds.Tables(0).NewRow()
            myRow.Item("Guid") = guid
            myRow.Item("Applikation") = adr.Item("Applikation")
            myRow.Item("Beschreibung") = adr.Item("Description")
            ds.Tables(0).Rows.Add(myRow)
        Next

        ' The name differs in case from the one given to Fill. DataSet lookup falls back to a
        ' case-insensitive match when only one table fits, so this resolves to the filled table.
        sda.Update(ds, "Arcobjectappl")
        ds = Nothing
        sda = Nothing
        sc.Close()
        sc = Nothing
    End Sub
    ''' <summary>
    ''' Same replace-all pattern as save_appl, against ApplikationArchitekturObjectVirt.
    ''' </summary>
    Private Sub save_Virt(ByRef data As DataTable, ByVal guid As String)
        If data.Rows.Count < 1 Then Exit Sub
        data.AcceptChanges()

        Dim sc As New SqlConnection
        Dim sda As New SqlDataAdapter("select * from ApplikationArchitekturObjectVirt where guid = @guid", sc)
        sda.SelectCommand.Parameters.AddWithValue("@guid", If(guid, ""))
        Dim scb As New SqlCommandBuilder(sda)
        Dim ds As New DataSet()
        sc.ConnectionString = ConnectionString

        sc.Open()
        sda.Fill(ds, "ArcObjectVirt")
        For Each dr As DataRow In ds.Tables(0).Rows
            dr.Delete()
        Next

        For Each adr As DataRow In data.Rows
            Dim myRow As DataRow = ds.Tables(0).NewRow()
            myRow.Item("Guid") = guid
            myRow.Item("Applikation") = adr.Item("Applikation")
            myRow.Item("Beschreibung") = adr.Item("Description")
            ds.Tables(0).Rows.Add(myRow)
        Next

        sda.Update(ds, "ArcobjectVirt")
        ds = Nothing
        sda = Nothing
        sc.Close()
        sc = Nothing
    End Sub
    ''' <summary>
    ''' Same replace-all pattern as save_appl, against ApplikationArchitekturObjectSST, also copying
    ''' the SST and SSTType columns.
    ''' </summary>
    Private Sub save_SST(ByRef data As DataTable, ByVal guid As String)
        If data.Rows.Count < 1 Then Exit Sub
        data.AcceptChanges()

        Dim sc As New SqlConnection
        Dim sda As New SqlDataAdapter("select * from ApplikationArchitekturObjectSST where guid = @guid", sc)
        sda.SelectCommand.Parameters.AddWithValue("@guid", If(guid, ""))
        Dim scb As New SqlCommandBuilder(sda)
        Dim ds As New DataSet()
        sc.ConnectionString = ConnectionString

        sc.Open()
        sda.Fill(ds, "ArcObjectsst")
        For Each dr As DataRow In ds.Tables(0).Rows
            dr.Delete()
        Next

        For Each adr As DataRow In data.Rows
            Dim myRow As DataRow = ds.Tables(0).NewRow()
            myRow.Item("Guid") = guid
            myRow.Item("SST") = adr.Item("SST")
            myRow.Item("Beschreibung") = adr.Item("Description")
            myRow.Item("SSTType") = adr.Item("SSTType")
            ds.Tables(0).Rows.Add(myRow)
        Next

        sda.Update(ds, "ArcobjectSST")
        ds = Nothing
        sda = Nothing
        sc.Close()
        sc = Nothing
    End Sub
    ''' <summary>
    ''' Attaches database metadata to the shapes already loaded into Diagram1, so it must run after
    ''' LoadFromFile. Object rows are filtered by ImageNo and ApplikationNr, and a shape matches a
    ''' row when its HyperLink equals the row's guid.
    ''' </summary>
    Private Sub Load_Data()
        Dim sc As New SqlConnection
        ' Both values are joined into the SQL text. For a non-negative number, Str adds a leading
        ' space, so 7 becomes " 7", which SQL ignores.
        Dim sda As New SqlDataAdapter("select * from ApplikationArchitekturObject where imageno=" & ImageNo & " and applikationnr = " & Str(ApplikationNr), sc)
        Dim scb As New SqlCommandBuilder(sda)
        Dim ds As New DataSet()
        sc.ConnectionString = ConnectionString

        sc.Open()
        sda.Fill(ds, "ArcObject")
        '###################################################################
        ' Sonderlocke
        Dim sondernode As Boolean = False
        ' Shapes Loopen
        For idx As Integer = 0 To Me.Diagram1.Nodes.Count - 1
            ' Nur Shapes auswaehlen
            If Me.Diagram1.Nodes(idx).ToString.IndexOf("ShapeNode") > 0 Then
                sondernode = False
                Try
                    ' The type check above matches text containing ShapeNode after position 0,
                    ' such as a namespace-qualified type name. Any failure in building a tag falls
                    ' to the empty Catch, and that node is left untagged.
                    Dim node As ShapeNode = Me.Diagram1.Nodes(idx)
                    ' Dataset aus Datenbank abklappern
                    For Each dr As DataRow In ds.Tables(0).Rows
                        ' Wenn Guid als Hyperlink im Node stimmt...
                        If dr("guid") = node.HyperLink Then
                            ' ...Tag aus den Daten erzeugen
                            Dim td As New ShapeTagData(node.Text) ' Bestehender Text des Shapes soll der Name der Installierten Datenbank sein
                            ' Lokale Sonderlocke setzen um zu sehen dass das funktioniert hat
                            sondernode = True
                            ' Und alle Daten aus der Datenbank haengen, die zu diesem Shape gehoeren(Guid)
                            td.Guid = dr("Guid")
                            ' A DBNull Name throws here, so the node gets no tag and none of the
                            ' child loads below run for it.
                            td.Name = dr("Name")
                            td.Description = dr("Description").ToString  ' ACHTUNG: td.Description = dr("Description") geht hier nicht, daher ToString
                            ' Each loader opens its own connection and, through ByRef, replaces
                            ' the tag's table with a fresh copy. The column aliases give the names
                            ' that the save_ methods later read back.
                            Load_db(td.DB, td.Guid)
                            Load_appl(td.Appl, td.Guid)
                            Load_Virt(td.Virt, td.Guid)
                            Load_SST(td.SST, td.Guid)
                            ' Tag in Diagrammtag ablegen
                            node.Tag = td
                            ' Und ganz wichtig! Shape neu setzen, Tag wird sonst nicht gespeichert!
                            node.Shape = New_ObjectShape()
                            ' The hyperlink is written again from the database guid after the
                            ' shape is replaced, so it stays the key that the next Load_Data
                            ' matches on.
                            node.HyperLink = td.Guid
                            ' Only the first row with a matching guid is used, and later
                            ' duplicates are ignored.
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                    ' Leere Shapes produzieren sonst vertypung und Fehler in der Folge
                End Try
            End If
        Next
        ds = Nothing
        sda = Nothing
        sc.Close()
        sc = Nothing

    End Sub
    ''' <summary>
    ''' Returns in data a detached copy of the ApplikationArchitekturObjectdb rows for the guid,
    ''' with datenbank renamed dbname and beschreibung renamed description. When there are no rows,
    ''' the result is an empty table that still has these columns.
    ''' </summary>
    Private Sub Load_db(ByRef data As DataTable, ByVal guid As String)
        Dim sc As New SqlConnection
        Dim sda As New SqlDataAdapter("select guid, datenbank as dbname, beschreibung as description from ApplikationArchitekturObjectdb where guid = @guid", sc)
        sda.SelectCommand.Parameters.AddWithValue("@guid", If(guid, ""))
        Dim scb As New SqlCommandBuilder(sda)
        Dim ds As New DataSet()
        sc.ConnectionString = ConnectionString

        sc.Open()
        sda.Fill(ds, "ArcObjectdb")
        ' Copy detaches the table from ds, so it stays usable after ds is released.
        data = ds.Tables(0).Copy()
        ds = Nothing
        sda = Nothing
        sc.Close()
        sc = Nothing
    End Sub
    ''' <summary>
    ''' Produces the columns guid, applikation and description, which save_appl reads back as
    ''' Applikation and Description. DataRow column lookup ignores case.
    ''' </summary>
    Private Sub Load_appl(ByRef data As DataTable, ByVal guid As String)
        Dim sc As New SqlConnection
        Dim sda As New SqlDataAdapter("select guid, applikation, beschreibung as description from ApplikationArchitekturObjectAppl where guid = @guid", sc)
        sda.SelectCommand.Parameters.AddWithValue("@guid", If(guid, ""))
        Dim scb As New SqlCommandBuilder(sda)
        Dim ds As New DataSet()
        sc.ConnectionString = ConnectionString

        sc.Open()
        sda.Fill(ds, "ArcObjectappl")
        data = ds.Tables(0).Copy()
        ds = Nothing
        sda = Nothing
        sc.Close()
        sc = Nothing
    End Sub
    ''' <summary>
    ''' Same as Load_appl, against ApplikationArchitekturObjectVirt, whose rows save_Virt writes.
    ''' </summary>
    Private Sub Load_Virt(ByRef data As DataTable, ByVal guid As String)
        Dim sc As New SqlConnection
        Dim sda As New SqlDataAdapter("select guid, applikation, beschreibung as description from ApplikationArchitekturObjectVirt where guid = @guid", sc)
        sda.SelectCommand.Parameters.AddWithValue("@guid", If(guid, ""))
        Dim scb As New SqlCommandBuilder(sda)
        Dim ds As New DataSet()
        sc.ConnectionString = ConnectionString

        sc.Open()
        sda.Fill(ds, "ArcObjectVirt")
        data = ds.Tables(0).Copy()
        ds = Nothing
        sda = Nothing
        sc.Close()
        sc = Nothing
    End Sub
    ''' <summary>
    ''' Produces sst, description and ssttype, the columns save_SST reads back.
    ''' </summary>
    Private Sub Load_SST(ByRef data As DataTable, ByVal guid As String)
        Dim sc As New SqlConnection
        Dim sda As New SqlDataAdapter(("select guid, sst, beschreibung as description, ssttype" +
         " from ApplikationArchitekturObjectsst where guid = @guid"), sc)
        sda.SelectCommand.Parameters.AddWithValue("@guid", If(guid, ""))
        Dim scb As New SqlCommandBuilder(sda)
        Dim ds As New DataSet()
        sc.ConnectionString = ConnectionString

        sc.Open()
        sda.Fill(ds, "ArcObjectsst")
        data = ds.Tables(0).Copy()
        ds = Nothing
        sda = Nothing
        sc.Close()
        sc = Nothing
    End Sub
    ''' <summary>
    ''' Stores the whole file in the even column for ImageNo (1→2, 2→4, 3→6, 4→8) of the
    ''' application's row, inserting the row if none exists. It returns True, or False after showing
    ''' a message. Save_Architekturfile uses the odd column next to each one.
    ''' </summary>
    Public Function Save_ImageFile(ByVal Applikationnr As Integer, ByVal iFilename As String)

        Dim sc As New SqlConnection
        Dim sda As New SqlDataAdapter("select * from ApplikationArchitektur where applikationnr = " & Str(Applikationnr), sc)
        Dim scb As New SqlCommandBuilder(sda)
        Dim ds As New DataSet()

        ' The file is read before the Try, so an I/O error here reaches the caller instead of
        ' returning False.
        Dim fst As New FileStream(iFilename, FileMode.OpenOrCreate, FileAccess.Read)
        ' A VB array bound is the upper index, so the buffer holds Length+1 bytes with a trailing
        ' zero. A 100-byte file is stored as 101 bytes. Get_Architekturfile writes UBound bytes,
        ' so it gives back 100.
        Dim bytTemp(fst.Length) As Byte
        fst.Read(bytTemp, 0, CInt(fst.Length))
        fst.Close()

        Try
            sc.ConnectionString = ConnectionString
            sc.Open()
            sda.Fill(ds, "RptFile")
            ' A new row gets only the application number in column 0 and the one image column. An
            ' ImageNo outside 1 to 4 inserts a row with no image, or leaves an existing row
            ' unchanged.
            If ds.Tables(0).Rows.Count = 0 Then
                ' NEU anlegen -> Ohne Applikation
                Dim mydataRow As DataRow = ds.Tables(0).NewRow
                mydataRow(0) = Applikationnr
                Select Case ImageNo
                    Case 1
                        ' Für Objekte
                        mydataRow(2) = bytTemp
                    Case 2
                        mydataRow(4) = bytTemp
                    Case 3
                        mydataRow(6) = bytTemp
                    Case 4
                        mydataRow(8) = bytTemp
                End Select
                ds.Tables(0).Rows.Add(mydataRow)
                sda.Update(ds, "RptFile")
            Else
                ' ÄNDERN -> Mit Applikation
                Dim mydataRow As DataRow = ds.Tables(0).Rows(0)
                Select Case ImageNo
                    Case 1
                        ' Für Objekte
                        mydataRow(2) = bytTemp
                    Case 2
                        mydataRow(4) = bytTemp
                    Case 3
                        mydataRow(6) = bytTemp
                    Case 4
                        mydataRow(8) = bytTemp
                End Select
                sda.Update(ds, "RptFile")
            End If
        Catch ex As Exception
            ' Database errors are shown to the user, and the function returns False with the
            ' connection closed.
            MsgBox(ex.Message)
            sc.Close()
            Return False
        End Try
        fst = Nothing
        scb = Nothing
        ds = Nothing
        sda = Nothing
        sc.Close()
        sc = Nothing
        Return True
    End Function
    ''' <summary>
    ''' Same flow as Save_ImageFile, but it writes the odd columns (1→1, 2→3, 3→5, 4→7). These are
    ''' the columns Get_Architekturfile reads.
    ''' </summary>
    Public Function Save_Architekturfile(ByVal Applikationnr As Integer, ByVal iFilename As String)

        Dim sc As New SqlConnection
        Dim sda As New SqlDataAdapter("select * from ApplikationArchitektur where  applikationnr = " & Str(Applikationnr), sc)
        Dim scb As New SqlCommandBuilder(sda)
        Dim ds As New DataSet()

        Dim fst As New FileStream(iFilename, FileMode.OpenOrCreate, FileAccess.Read)
        Dim bytTemp(fst.Length) As Byte
        fst.Read(bytTemp, 0, CInt(fst.Length))
        fst.Close()

        Try
            sc.ConnectionString = ConnectionString
            sc.Open()
            sda.Fill(ds, "RptFile")
            If ds.Tables(0).Rows.Count = 0 Then
                ' NEU anlegen -> Ohne Applikation
                Dim mydataRow As DataRow = ds.Tables(0).NewRow
                mydataRow(0) = Applikationnr
                Select Case ImageNo
                    Case 1
                        ' Für Objekte
                        mydataRow(1) = bytTemp
                    Case 2
                        mydataRow(3) = bytTemp
                    Case 3
                        mydataRow(5) = bytTemp
                    Case 4
                        mydataRow(7) = bytTemp
                End Select
                ds.Tables(0).Rows.Add(mydataRow)
                sda.Update(ds, "RptFile")
            Else
                ' ÄNDERN -> Mit Applikation
                Dim mydataRow As DataRow = ds.Tables(0).Rows(0)
                Select Case ImageNo
                    Case 1
                        ' Für Objekte
                        mydataRow(1) = bytTemp
                    Case 2
                        mydataRow(3) = bytTemp
                    Case 3
                        mydataRow(5) = bytTemp
                    Case 4
                        mydataRow(7) = bytTemp
                End Select
                sda.Update(ds, "RptFile")
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
            sc.Close()
            Return False
        End Try
        fst = Nothing
        scb = Nothing
        ds = Nothing
        sda = Nothing
        sc.Close()
        sc = Nothing
        Return True
    End Function
    ''' <summary>
    ''' Writes the blob for ImageNo to a file and returns its path, or an empty string on any
    ''' failure. The image buttons pass that result straight to LoadFromFile, whose exception on an
    ''' empty path they swallow, which leaves the diagram empty.
    ''' </summary>
    Public Function Get_Architekturfile(ByVal Applikationnr As String, Optional ByVal fname As String = "") As String
        Dim sc As New SqlConnection
        Dim sda As New SqlDataAdapter("select * from ApplikationArchitektur where  applikationnr = " & Str(Applikationnr), sc)
        Dim scb As New SqlCommandBuilder(sda)
        Dim ds As New DataSet()
        Dim strTargetFilePath As String = ""
        Dim adr As DataRow
        Dim bytData() As Byte
        Dim Datei As FileStream
        Dim Laenge As Long
        Try
            sc.ConnectionString = ConnectionString

            sc.Open()
            sda.Fill(ds, "RptFile")
            ' With no row for the application this throws, and the Catch returns an empty string.
            adr = ds.Tables(0).Rows(0)
            ' By default the file goes to TempFilePath as architekturfile.xml, which each call
            ' overwrites. A non-empty fname replaces this path.
            strTargetFilePath = TempFilePath & "architekturfile.xml"

            If fname <> "" Then strTargetFilePath = fname
            Select Case ImageNo
                Case 1
                    ' Für Objekte
                    bytData = adr(1)
                Case 2
                    bytData = adr(3)
                Case 3
                    bytData = adr(5)
                Case 4
                    bytData = adr(7)
            End Select
            ' If the column is DBNull, the cast above throws. If ImageNo is outside 1 to 4,
            ' bytData stays Nothing and UBound throws. Both cases end in the Catch. The count
            ' written is the array length minus one, matching the extra byte added when saving.
            Laenge = UBound(bytData)
            Datei = New FileStream(strTargetFilePath, FileMode.Create, FileAccess.Write)
            Datei.Write(bytData, 0, Laenge)
            Datei.Close()
            Datei = Nothing
        Catch ex As Exception
            sc.Close()
            Get_Architekturfile = ""
            Exit Function
        End Try
        scb = Nothing
        ds = Nothing
        sda = Nothing
        sc.Close()
        sc = Nothing
        Get_Architekturfile = strTargetFilePath
    End Function

    Private Sub ToolStripButton2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        ' Zoom buttons pass straight through to the view; 2 zooms out, 3 zooms in.
        Me.DiagramView1.ZoomOut()
    End Sub

    Private Sub ToolStripButton3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click
        Me.DiagramView1.ZoomIn()
    End Sub

    Private Sub ToolStripButton4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton4.Click
        Me.SaveFileDialog1.DefaultExt.Insert(0, "*.png")
        Me.SaveFileDialog1.Filter = "BMP-Dateien|*.BMP|JPG-Dateien|*.JPG|PNG-Dateien|*.PNG"
        If Me.SaveFileDialog1.ShowDialog() <> DialogResult.OK Then Exit Sub
        ' Modifizierte Routine nach DI.HACK
        ' Basis: Translate Visio Shapes into DIUM.vb 2005.08.09
        Dim img As System.Drawing.Image
        Dim ic_ht As Integer
        ' The export size is the background image size divided by 3.79 and converted to Integer,
        ' so a 1000-pixel width gives 264. A background image must be set, or this throws.
        Dim ic_wd As Integer = Me.Diagram1.BackgroundImage.Width / 3.79
        ic_ht = Me.Diagram1.BackgroundImage.Height / 3.79
        ' The capture rectangle starts at (1,1), so it covers the diagram area that the size above
        ' derives from the background image.
        img = Me.Diagram1.CreateImage(New System.Drawing.Rectangle(1, 1, ic_wd, ic_ht), 100)
        If Me.SaveFileDialog1.FileName <> "" Then
            ' The extension is matched anywhere in the uppercased path, and the file is saved
            ' under the chosen path. A name containing none of BMP, JPG or PNG writes nothing.
            Dim myStr As String = UCase(SaveFileDialog1.FileName)
            If myStr.Contains(".BMP") Then img.Save(SaveFileDialog1.FileName, System.Drawing.Imaging.ImageFormat.Bmp)
            If myStr.Contains(".JPG") Then img.Save(SaveFileDialog1.FileName, System.Drawing.Imaging.ImageFormat.Jpeg)
            If myStr.Contains(".PNG") Then img.Save(SaveFileDialog1.FileName, System.Drawing.Imaging.ImageFormat.Png)
        End If
        ' The image is disposed even when no extension matched and nothing was written.
        img.Dispose()
    End Sub

    Private Sub ToolStripComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripComboBox1.SelectedIndexChanged
        ' The combo text picks the background image. This also sets the size used by the image
        ' export.
        Me.Diagram1.BackgroundImage = icons.Load_Backgroundimage(ToolStripComboBox1.Text)
        Me.DiagramView1.Refresh()
    End Sub

    Private Sub ToolStripSplitButton1_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub ToolStripButton5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton5.Click
        ' Buttons 5, 6, 7, 8 and 18 act as one radio group. Each handler checks its own button,
        ' clears the others, then sets the view behavior.
        Me.ToolStripButton5.Checked = True
        Me.ToolStripButton6.Checked = False
        Me.ToolStripButton7.Checked = False
        Me.ToolStripButton8.Checked = False
        Me.ToolStripButton18.Checked = False
        Me.DiagramView1.Behavior = MindFusion.Diagramming.Behavior.FlowChart
    End Sub

    Private Sub ToolStripButton6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton6.Click
        Me.ToolStripButton5.Checked = False
        Me.ToolStripButton6.Checked = True
        Me.ToolStripButton7.Checked = False
        Me.ToolStripButton8.Checked = False
        Me.ToolStripButton18.Checked = False
        Me.DiagramView1.Behavior = MindFusion.Diagramming.Behavior.LinkShapes
    End Sub

    Private Sub ToolStripButton7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton7.Click
        Me.ToolStripButton5.Checked = False
        Me.ToolStripButton6.Checked = False
        Me.ToolStripButton7.Checked = True
        Me.ToolStripButton8.Checked = False
        Me.ToolStripButton18.Checked = False
        Me.DiagramView1.Behavior = MindFusion.Diagramming.Behavior.DrawControls
    End Sub

    Private Sub KopierenToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles KopierenToolStripMenuItem.Click
        ' Copies the selection to the clipboard.
        Me.DiagramView1.CopyToClipboard(True, True)
    End Sub

    Private Sub EinfügenToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EinfügenToolStripMenuItem.Click
        ' Pastes from the clipboard with an offset of (10,10).
        Me.DiagramView1.PasteFromClipboard(10, 10)
    End Sub

    Private Sub ShapesToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShapesToolStripMenuItem.Click
        ' The menu items call the button handlers, so the toolbar check state stays in step with
        ' the chosen mode.
        ToolStripButton5_Click(sender, e)
    End Sub

    Private Sub LinksToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinksToolStripMenuItem.Click
        ToolStripButton6_Click(sender, e)
    End Sub

    Private Sub VerbinderToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VerbinderToolStripMenuItem.Click
        ToolStripButton7_Click(sender, e)
    End Sub

    Private Sub ToolStripButton8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton8.Click
        Me.ToolStripButton5.Checked = False
        Me.ToolStripButton6.Checked = False
        Me.ToolStripButton7.Checked = False
        Me.ToolStripButton8.Checked = True
        Me.ToolStripButton18.Checked = False
        Me.DiagramView1.Behavior = MindFusion.Diagramming.Behavior.Modify
    End Sub

    Private Sub AuswahlToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AuswahlToolStripMenuItem.Click
        ToolStripButton8_Click(sender, e)
    End Sub

#Region "Bildercontrol"
    Private Sub ToolStripButton9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton9.Click
        ' Check_Changes runs while ImageNo and the nodes still belong to the image being left.
        ' Moving it below the assignment would make it act on the new image.
        Check_Changes()
        Me.ToolStripButton9.Checked = True
        Me.ToolStripButton10.Checked = False
        Me.ToolStripButton11.Checked = False
        Me.ToolStripButton12.Checked = False

        ' ImageNo selects the blob column in Get_Architekturfile and filters the object rows in
        ' Load_Data. It must be set before both.
        ImageNo = 1
        ' The nodes are cleared first, so a failed load leaves an empty diagram rather than the
        ' previous image.
        Me.Diagram1.Nodes.Clear()
        Me.DiagramView1.Refresh()
        Try
            ' The file must be loaded before Load_Data, which only tags nodes that already exist.
            ' The empty Catch hides any failure from the user.
            Me.Diagram1.LoadFromFile(Get_Architekturfile(m_applikationnr))
            Load_Data()
        Catch
        End Try
        ' Dirty is reset so that loading does not count as an unsaved change at the next
        ' Check_Changes.
        Me.Diagram1.Dirty = False
    End Sub

    Private Sub ToolStripButton10_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton10.Click
        Check_Changes()
        Me.ToolStripButton9.Checked = False
        Me.ToolStripButton10.Checked = True
        Me.ToolStripButton11.Checked = False
        Me.ToolStripButton12.Checked = False

        ImageNo = 2
        Me.Diagram1.Nodes.Clear()
        Me.DiagramView1.Refresh()
        Try
            ' Same load sequence as button 9, for image 2.
            Me.Diagram1.LoadFromFile(Get_Architekturfile(m_applikationnr))
            Load_Data()
        Catch
        End Try
        Me.Diagram1.Dirty = False
    End Sub

    Private Sub ToolStripButton11_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton11.Click
        Check_Changes()
        Me.ToolStripButton9.Checked = False
        Me.ToolStripButton10.Checked = False
        Me.ToolStripButton11.Checked = True
        Me.ToolStripButton12.Checked = False

        ImageNo = 3
        Me.Diagram1.Nodes.Clear()
        Me.DiagramView1.Refresh()
        Try
            ' Same load sequence as button 9, for image 3.
            Me.Diagram1.LoadFromFile(Get_Architekturfile(m_applikationnr))
            Load_Data()
        Catch
        End Try
        Me.Diagram1.Dirty = False
    End Sub


    Private Sub ToolStripButton12_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton12.Click
        Check_Changes()
        Me.ToolStripButton9.Checked = False
        Me.ToolStripButton10.Checked = False
        Me.ToolStripButton11.Checked = False
        Me.ToolStripButton12.Checked = True
        Me.Diagram1.Nodes.Clear()
        Me.DiagramView1.Refresh()

        ' Here ImageNo is set after the nodes are cleared, but still before the file is fetched
        ' and loaded, which is where it is read.
        ImageNo = 4
        Try
            Me.Diagram1.LoadFromFile(Get_Architekturfile(m_applikationnr))
            Load_Data()
        Catch
        End Try
        Me.Diagram1.Dirty = False

    End Sub
#End Region
End Class
