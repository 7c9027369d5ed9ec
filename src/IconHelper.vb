Imports System.Drawing
Imports System.IO
Imports System.Data.OleDb
Imports System.ComponentModel.Component
Imports System.Diagnostics.Debug
Public Class IconHelper

    Private icfIconFile As IconFile

    Public ReadOnly Property CurrentIcon() As IconImage
        Get
            ' Nothing until Load_Treeview has read an icon.
            If icfIconFile Is Nothing Then
                Return Nothing
            Else
                Return icfIconFile.Entries(0)
            End If
        End Get
    End Property

    Public Sub Load_Treeview(ByRef tv As System.Windows.Forms.TreeView, ByRef imglst As ImageList, ByRef imglst2 As ImageList)

        Dim drIcon As System.Data.DataRow
        Dim bmpIcon As Bitmap
        Dim ds As New DataSet
        Dim strIcon As String
        Dim parentKey As Integer
        Dim ndIconp0 As New TreeNode
        Dim ndIconp1 As New TreeNode
        Dim ndIconp2 As New TreeNode

        ' Clearing first keeps each new image at index Count - 1, which the nodes store.
        imglst.Images.Clear()
        imglst2.Images.Clear()
        tv.Nodes.Clear()

        strIcon = ""
        ' Any other failure stops the loop; nodes added so far remain.
        Try

            ' Geändert: Daten kommen jetzt von XML-Datei nicht mehr aus der Datenbank
            ds.ReadXml(ApplicationPath() & "icons\komponenten.xml")

            For Each drIcon In ds.Tables(0).Rows

                ' Rows are read in file order and nest under the last top-level and sub node seen,
                ' so the XML order decides the tree. The text columns are converted by late
                ' binding for the numeric compares.
                If drIcon("Parentid") = 0 Then

                    'einfügen der Toplevelelemente
                    ndIconp0 = tv.Nodes.Add(drIcon("Bezeichnung"))
                    If drIcon("Icon") <> "" Then
                        ' The Icon column holds a file name relative to the Icons folder.
                        strIcon = ApplicationPath() & "Icons\" & drIcon("Icon")
                        bmpIcon = New Bitmap(IO.File.OpenRead(strIcon))
                        imglst.Images.Add(bmpIcon)
                        ndIconp0.ImageIndex = imglst.Images.Count - 1
                        ndIconp0.SelectedImageIndex = imglst.Images.Count - 1
                        ndIconp0.Tag = drIcon("Type")
                    End If
                    ' Remembers the key of the last top-level row; only its two-character keyed
                    ' children match the branch below.
                    parentKey = drIcon("Key")

                ElseIf drIcon("Type") = "" Then

                    'einfügen der Subelemente (siehe Werkzeugbar Textfelder, komplexe Formen)
                    ndIconp1 = ndIconp0.Nodes.Add(drIcon("Bezeichnung"))
                    If drIcon("Icon") <> "" Then
                        strIcon = ApplicationPath() & "Icons\" & drIcon("Icon")
                        bmpIcon = New Bitmap(IO.File.OpenRead(strIcon))
                        imglst.Images.Add(bmpIcon)
                        ndIconp1.ImageIndex = imglst.Images.Count - 1
                        ndIconp1.SelectedImageIndex = imglst.Images.Count - 1
                        ndIconp1.Tag = drIcon("Type")
                    End If

                ElseIf drIcon("parentid") = parentKey And drIcon("key").ToString.Length = 2 Then
                    'einfügen der Subelemente

                    ndIconp1 = ndIconp0.Nodes.Add(drIcon("Bezeichnung"))
                    If drIcon("Icon") <> "" Then
                        strIcon = ApplicationPath() & "Icons\" & drIcon("Icon")
                        bmpIcon = New Bitmap(IO.File.OpenRead(strIcon))
                        imglst.Images.Add(bmpIcon)
                        ndIconp1.ImageIndex = imglst.Images.Count - 1
                        ndIconp1.SelectedImageIndex = imglst.Images.Count - 1
                        ndIconp1.Tag = drIcon("Type")
                    End If

                Else
                    'einfügen der SubSubelemente 

                    ndIconp2 = ndIconp1.Nodes.Add(drIcon("Bezeichnung"))
                    If drIcon("Icon") <> "" Then
                        strIcon = ApplicationPath() & "Icons\" & drIcon("Icon")
                        ' Here a failing bitmap only shows a message, and the loop goes on with the
                        ' next row, so that imglst2 gets no image for it either.
                        Try
                            bmpIcon = New Bitmap(IO.File.OpenRead(strIcon))
                            imglst.Images.Add(bmpIcon)
                            ndIconp2.ImageIndex = imglst.Images.Count - 1
                            ndIconp2.SelectedImageIndex = imglst.Images.Count - 1
                            ndIconp2.Tag = drIcon("Type")
                        Catch ex As Exception
                            MsgBox(ex.Message)
                            Continue For
                        End Try
                    End If

                End If

                ' Reads the same file through IconFile for imglst2, so imglst2 gets one entry per
                ' image of imglst. CurrentIcon then refers to the last file read.
                If drIcon("Icon") <> "" Then
                    icfIconFile = New IconFile(strIcon)
                    Dim objIcon As IconImage = icfIconFile.Entries(0)
                    imglst2.Images.Add(objIcon.Icon)
                End If

            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Public Function Load_Backgroundimage(ByVal imagename As String) As Image

        Dim bmp As Bitmap
        ' The Bitmap keeps the file open until it is disposed.
        bmp = New Bitmap(IO.File.OpenRead(ApplicationPath() & "Icons\Background_Images\" & imagename))
        Return bmp

    End Function

    ''' <summary>
    ''' Lists every file name, with no filter, in the form Load_Backgroundimage expects.
    ''' </summary>
    Public Function Background_Images(ByRef cb) As Object

        cb.items.clear()


        Dim di As New IO.DirectoryInfo(ApplicationPath() & "Icons\Background_Images\")
        Dim aryFi As IO.FileInfo() = di.GetFiles("*.*")
        Dim fi As IO.FileInfo

        For Each fi In aryFi
            cb.items.add(fi.name)
        Next


    End Function

    Public Function ApplicationPath() As String
        ' Returns the folder of the entry assembly, with a trailing backslash.
        Return IO.Path.GetDirectoryName(System.Reflection.Assembly. _
            GetEntryAssembly().Location) & "\"
    End Function


End Class
