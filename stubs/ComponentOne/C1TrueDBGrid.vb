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

        ' Mono's DataGridView adds a bound row twice when the user enters the new row, and its
        ' editing of that row breaks on Tab. So the grid adds the row to the table itself, as an
        ' ordinary row, before the user enters it.
        Protected Overrides Function SetCurrentCellAddressCore(ByVal columnIndex As Integer, ByVal rowIndex As Integer, ByVal setAnchorCellAddress As Boolean, ByVal validateCurrentCell As Boolean, ByVal throughMouseClick As Boolean) As Boolean
            If rowIndex >= 0 AndAlso rowIndex = NewRowIndex AndAlso DataSource IsNot Nothing Then
                Dim list = CType(BindingContext(DataSource, MyBase.DataMember), CurrencyManager)
                AllowUserToAddRows = False
                list.AddNew()
                list.EndCurrentEdit()
                AllowUserToAddRows = True
                list.Refresh()
            End If
            Return MyBase.SetCurrentCellAddressCore(columnIndex, rowIndex, setAnchorCellAddress, validateCurrentCell, throughMouseClick)
        End Function
    End Class

End Namespace
