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

        ''' <summary>A DataMember that names the bound DataTable itself binds the grid to that table.</summary>
        Public Shadows Property DataMember As String
            Get
                Return MyBase.DataMember
            End Get
            Set(value As String)
                Dim table = TryCast(DataSource, DataTable)
                MyBase.DataMember = If(table IsNot Nothing AndAlso table.TableName = value, "", value)
            End Set
        End Property
    End Class

End Namespace
