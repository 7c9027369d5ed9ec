' Stand-in for ComponentOne's C1TrueDBGrid, written from the calls of frmDescription and ShapeTagData:
' a grid bound through DataSource and DataMember whose rows can be edited, added and deleted.
Namespace C1.Win.C1TrueDBGrid

    Public Class C1TrueDBGrid
        Inherits DataGridView

        Public Sub New()
            AllowUserToAddRows = True
            AllowUserToDeleteRows = True
            AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        End Sub
    End Class

End Namespace
