''' <summary>
''' Edits an object's name, description and its four tables (Datenbanken, Applikationen,
''' Virtualisierung, Schnittstellen). OK returns DialogResult.OK, Abbrechen Cancel.
''' </summary>
Public Class frmDescription

    ''' <summary>
    ''' A cell or new row still being edited is written to its table before the dialog closes.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        For Each grid As DataGridView In New DataGridView() {c1db, c1appl, c1virt, C1SSt}
            grid.EndEdit()
            If grid.DataSource IsNot Nothing Then BindingContext(grid.DataSource, grid.DataMember).EndCurrentEdit()
        Next
    End Sub
End Class
