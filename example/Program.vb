''' <summary>
''' The host of DiagramControl: a window with the control docked. Command line: the connection
''' string and the application number to load.
''' </summary>
Module Program

    Sub Main(ByVal args As String())
        Application.EnableVisualStyles()
        Dim form As New Form With {.Text = "DiagramControl", .Width = 1200, .Height = 750}
        Dim diagram As New DiagramControl.DiagramControl With {.Dock = DockStyle.Fill}
        form.Controls.Add(diagram)
        diagram.ConnectionString = args(0)
        diagram.TempFilePath = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "DiagramControl")).FullName & IO.Path.DirectorySeparatorChar
        diagram.Mitarbeiternr = 1
        diagram.Init_Diagram()
        diagram.ApplikationNr = CInt(args(1))
        Application.Run(form)
    End Sub

End Module
