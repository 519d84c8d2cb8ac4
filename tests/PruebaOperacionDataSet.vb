Imports System.Web.UI.WebControls

Public Class PruebaOperacionDataSet
    Private ReadOnly op As New OperacionDataSet
    ''' <summary>
    ''' Each test gets its own clients, since most calls here change ds in place.
    ''' </summary>
    Private ReadOnly ds As DataSet = CreaClientes()

    ''' <summary>
    ''' Reads the Seleccionado flag of each Clientes row in row order, to compare it with the grid
    ''' marks.
    ''' </summary>
    Private Function Marcas() As Boolean()
        Return ds.Tables("Clientes").Rows.Cast(Of DataRow).Select(Function(r) CBool(r("Seleccionado"))).ToArray()
    End Function

    <Fact>
    Public Sub LimpiarDataSetBorraLosRenglones()
        ' Clearing by index 1 empties Clientes and returns the same DataSet, while table 0 keeps
        ' its one row.
        Assert.Same(ds, op.LimpiarDataSet(ds, 1))
        Assert.Equal(0, ds.Tables(1).Rows.Count)
        Assert.Equal(1, ds.Tables(0).Rows.Count)
    End Sub

    <Fact>
    Public Sub ImportarSeleccionadosDeDataSetDejaSoloLosQueCumplen()
        ' The filter works in place on the same table: Edad 30 keeps Ana and Carla.
        Assert.Same(ds, op.ImportarSeleccionadosDeDataSet(ds, "Clientes", "30", "Edad"))
        Assert.Equal("Ana,Carla", Nombres(ds.Tables("Clientes")))
        ' Text values are passed already quoted, as a DataView filter expression needs them.
        op.ImportarSeleccionadosDeDataSet(ds, "1", "'Carla'", "Nombre")
        Assert.Equal("Carla", Nombres(ds.Tables(1)))
        ' An unknown column gives Nothing rather than an exception.
        Assert.Null(op.ImportarSeleccionadosDeDataSet(ds, "1", "30", "NoExiste"))
    End Sub

    <Fact>
    Public Sub MarcarSeleccionadosEnDataSetCopiaLasCasillasDelGrid()
        ' False builds a grid of check boxes, read through Casilla; True, below, builds radio
        ' buttons.
        Dim grid As GridView = CreaGrid(ds, False)
        ' Ana is marked in the data but unchecked in the grid, so the copy must also clear marks.
        ds.Tables("Clientes").Rows(0)("Seleccionado") = True
        Casilla(grid, 1).Checked = True
        Casilla(grid, 2).Checked = True
        ' The last argument is 1 with the check box grid and 2 with the radio grid, in every call
        ' of this file.
        op.MarcarSeleccionadosEnDataSet(ds, "Clientes", "Id", "Seleccionado", grid, 0, 1, 1)
        ' Rows follow grid order: Ana becomes False, Beto and Carla True.
        Assert.Equal({False, True, True}, Marcas())
        ' The default view must be left unfiltered, so later reads of the table see every row.
        Assert.Equal("", ds.Tables("Clientes").DefaultView.RowFilter)

        Dim gridRadio As GridView = CreaGrid(ds, True)
        CType(gridRadio.Rows(0).Cells(1).Controls(1), RadioButton).Checked = True
        ' With radio buttons only the checked row, Ana, ends True.
        op.MarcarSeleccionadosEnDataSet(ds, "1", "Id", "Seleccionado", gridRadio, 0, 1, 2)
        Assert.Equal({True, False, False}, Marcas())
    End Sub

    <Fact>
    Public Sub MarcarSeleccionadosEnDataGridCopiaLasMarcasAlGrid()
        Dim grid As GridView = CreaGrid(ds, False)
        ' The data's False for Ana must win over her checked box.
        Casilla(grid, 0).Checked = True
        ds.Tables("Clientes").Rows(0)("Seleccionado") = False
        ds.Tables("Clientes").Rows(1)("Seleccionado") = True
        ' A DBNull mark leaves Carla's already checked box as it is, while Ana's False clears
        ' hers.
        ds.Tables("Clientes").Rows(2)("Seleccionado") = DBNull.Value
        Casilla(grid, 2).Checked = True
        op.MarcarSeleccionadosEnDataGrid(ds, "Clientes", "Id", "Seleccionado", grid, 0, 1, 1)
        Assert.Equal({False, True, True}, grid.Rows.Cast(Of GridViewRow).Select(Function(r) Casilla(grid, r.RowIndex).Checked).ToArray())
        Assert.Equal("", ds.Tables("Clientes").DefaultView.RowFilter)

        Dim gridRadio As GridView = CreaGrid(ds, True)
        ' Beto's True must reach the radio button of the second row.
        op.MarcarSeleccionadosEnDataGrid(ds, "1", "Id", "Seleccionado", gridRadio, 0, 1, 2)
        Assert.True(CType(gridRadio.Rows(1).Cells(1).Controls(1), RadioButton).Checked)
    End Sub

    <Fact>
    Public Sub FiltradoNoRepetidosEnDataSetDejaUnRenglonPorLlave()
        ' One row is kept for each distinct Edad, ordered by the key: Beto (25), then Ana (30),
        ' and Carla goes as the second 30; the source keeps all three rows.
        Dim resultado As DataSet = op.FiltradoNoRepetidosEnDataSet(ds, "Clientes", "Edad")
        Assert.Equal("Beto,Ana", Nombres(resultado.Tables(0)))
        Assert.Equal(3, ds.Tables("Clientes").Rows.Count)
    End Sub

    <Fact>
    Public Sub OrdenarEnDataSetUsaElOrdenDelGrid()
        Dim grid As New GridView
        ' The sort comes from the grid's SortExpr attribute, and the returned view also becomes
        ' the grid's DataSource.
        grid.Attributes("SortExpr") = "Nombre DESC"
        Dim vista As DataView = op.OrdenarEnDataSet(ds, "Clientes", grid)
        Assert.Same(vista, grid.DataSource)
        Assert.Equal({"Carla", "Beto", "Ana"}, vista.Cast(Of DataRowView).Select(Function(r) CStr(r("Nombre"))).ToArray())
        grid.Attributes.Remove("SortExpr")
        ' Without the attribute the view has no sort.
        Assert.Equal("", op.OrdenarEnDataSet(CreaClientes(), "1", grid).Sort)
    End Sub

    <Fact>
    Public Sub OrdenaColumnaEnDataSetOrdenaAscendenteODescendente()
        ' False sorts descending, so Edad 25 ends last.
        Dim vista As DataView = op.OrdenaColumnaEnDataSet(ds, "1", "Edad", False)
        Assert.Equal("Edad DESC", vista.Sort)
        Assert.Equal(25, vista(2)("Edad"))
        Assert.Equal("Edad ASC", op.OrdenaColumnaEnDataSet(ds, "Clientes", "Edad", True).Sort)
        ' The earlier vista now reads Beto first, so both calls sort one shared view, not separate
        ' copies.
        Assert.Equal("Beto", vista(0)("Nombre"))
        ' An empty column name keeps the existing sort instead of clearing it.
        Assert.Equal("Edad ASC", op.OrdenaColumnaEnDataSet(ds, "Clientes", "", False).Sort)
    End Sub

    <Fact>
    Public Sub EliminarElementoEnDataSetQuitaSoloElPrimero()
        ' Only the first match goes: Ana is removed, but Carla, with the same Edad 30, stays.
        op.EliminarElementoEnDataSet(ds, "Clientes", "Edad", "30")
        Assert.Equal("Beto,Carla", Nombres(ds.Tables("Clientes")))
        ' A value with no match deletes nothing.
        op.EliminarElementoEnDataSet(ds, "1", "Nombre", "Nadie")
        Assert.Equal(2, ds.Tables(1).Rows.Count)
    End Sub
End Class
