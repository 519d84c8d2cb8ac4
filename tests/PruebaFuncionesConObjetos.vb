Imports System.Web.UI.WebControls

Public Class PruebaFuncionesConObjetos
    Private ReadOnly funciones As New FuncionesConObjetos
    ''' <summary>
    ''' xUnit builds a new instance for each test, so clearing rows or adding columns in one test
    ''' never reaches another.
    ''' </summary>
    Private ReadOnly ds As DataSet = CreaClientes()
    Private ReadOnly grid As New GridView

    ''' <summary>
    ''' Joins the second cell of every bound row, where Nombre lands, with commas; an empty grid
    ''' gives "".
    ''' </summary>
    Private Function NombresEnGrid() As String
        Return String.Join(",", grid.Rows.Cast(Of GridViewRow).Select(Function(r) r.Cells(1).Text))
    End Function

    <Fact>
    Public Sub BuscarInformacionFiltraPorColumnaYLlenaElGrid()
        ' Starting on page 1 lets the test check that each search returns the grid to page 0.
        grid.PageIndex = 1
        ' An empty string is the success answer; Edad 30 matches Ana and Carla.
        Assert.Equal("", funciones.BuscarInformacion(ds, "Clientes", grid, "30", "Edad"))
        Assert.Equal("Ana,Carla", NombresEnGrid())
        Assert.Equal(0, grid.PageIndex)
        ' "1" names Clientes by index, and the currency text is accepted as a number, so success
        ' comes back even though no Edad matches and the grid is left empty.
        Assert.Equal("", funciones.BuscarInformacion(ds, "1", grid, "$1,025.50", "Edad"))
        Assert.Equal("", NombresEnGrid())
        ' Text columns match a case-insensitive part of the value: "ARL" is inside Carla.
        Assert.Equal("", funciones.BuscarInformacion(ds, "Clientes", grid, "ARL", "Nombre"))
        Assert.Equal("Carla", NombresEnGrid())
        ' The quote must not break the filter: the answer is success with no rows.
        Assert.Equal("", funciones.BuscarInformacion(ds, "Clientes", grid, "O'Brien", "Nombre"))
        Assert.Equal("", NombresEnGrid())
        ' The text is read as a date and matches only Beto's Alta.
        Assert.Equal("", funciones.BuscarInformacion(ds, "Clientes", grid, "01/06/2021", "Alta"))
        Assert.Equal("Beto", NombresEnGrid())
        Assert.Equal("", funciones.BuscarInformacion(ds, "Clientes", grid, "lo que sea", "--Todos--"))
        Assert.Equal("Ana,Beto,Carla", NombresEnGrid())
    End Sub

    <Fact>
    Public Sub BuscarInformacionRechazaValoresYTablasMalos()
        ' Each type check answers with its message instead of filling the grid.
        Assert.Equal("Debe Ingresar un valor númerico", funciones.BuscarInformacion(ds, "Clientes", grid, "treinta", "Edad"))
        Assert.Equal("Debe Ingresar una Fecha Valida", funciones.BuscarInformacion(ds, "Clientes", grid, "31/02/2021", "Alta"))
        ' An unknown table and a table with no rows give the same message.
        Assert.Equal("No hay Datos", funciones.BuscarInformacion(ds, "Proveedores", grid, "30", "Edad"))
        ds.Tables("Clientes").Rows.Clear()
        Assert.Equal("No hay Datos", funciones.BuscarInformacion(ds, "Clientes", grid, "30", "Edad"))
    End Sub

    <Fact>
    Public Sub BuscarInformacionDataSetDejaSoloLaCopiaFiltrada()
        ' The DataSet version hands back the very DataSet it got, cut down to one table that keeps
        ' all the Clientes columns and only the matching rows.
        Dim resultado As DataSet = funciones.BuscarInformacionDataSet(ds, "1", "30", "Edad")
        Assert.Same(ds, resultado)
        Assert.Equal(1, resultado.Tables.Count)
        Assert.Equal({"Id", "Nombre", "Edad", "Alta", "Seleccionado"}, resultado.Tables(0).Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray())
        Assert.Equal("Ana,Carla", Nombres(resultado.Tables(0)))

        ' New CreaClientes calls are made because the call above trimmed ds; "eto" matches only
        ' Beto.
        Dim porNombre As DataSet = funciones.BuscarInformacionDataSet(CreaClientes(), "Clientes", "eto", "Nombre")
        Assert.Equal("Beto", Nombres(porNombre.Tables(0)))
        ' A bad value or a missing table yields the message text instead of a DataSet.
        Assert.Equal("Debe Ingresar un valor númerico", funciones.BuscarInformacionDataSet(CreaClientes(), "Clientes", "x", "Edad"))
        Assert.Equal("No hay Datos", funciones.BuscarInformacionDataSet(CreaClientes(), "Proveedores", "30", "Edad"))
    End Sub

    <Fact>
    Public Sub AmbasBusquedasGuardanLosDecimalesYFiltranLosDemasTipos()
        ' The extra Decimal and Long columns, plus a marked Seleccionado, exercise the numeric and
        ' Boolean branches of both searches.
        Dim dt As DataTable = ds.Tables("Clientes")
        dt.Columns.Add("Saldo", GetType(Decimal))
        dt.Columns.Add("Folio", GetType(Long))
        For i As Integer = 0 To 2
            ' Saldo is 12.5, 12 and 0.5, so a search that dropped the decimals would also match
            ' Beto's 12.
            dt.Rows(i)("Saldo") = {12.5D, 12D, 0.5D}(i)
            ' Folio is 100, 101 and 102 for Ana, Beto and Carla.
            dt.Rows(i)("Folio") = 100L + i
        Next
        dt.Rows(1)("Seleccionado") = True
        ' The currency sign and the trailing zero are accepted; only 12.5 matches.
        Assert.Equal("", funciones.BuscarInformacion(ds, "Clientes", grid, "$12.50", "Saldo"))
        Assert.Equal("Ana", NombresEnGrid())
        Assert.Equal("", funciones.BuscarInformacion(ds, "Clientes", grid, "102", "Folio"))
        Assert.Equal("Carla", NombresEnGrid())
        Assert.Equal("", funciones.BuscarInformacion(ds, "Clientes", grid, "True", "Seleccionado"))
        Assert.Equal("Beto", NombresEnGrid())
        ' Each DataSet search gets a copy, because the search trims the DataSet it is given.
        Assert.Equal("Ana", Nombres(funciones.BuscarInformacionDataSet(ds.Copy(), "Clientes", "12.5", "Saldo").Tables(0)))
        Assert.Equal("Carla", Nombres(funciones.BuscarInformacionDataSet(ds.Copy(), "Clientes", "102", "Folio").Tables(0)))
        Assert.Equal("Beto", Nombres(funciones.BuscarInformacionDataSet(ds.Copy(), "Clientes", "True", "Seleccionado").Tables(0)))
    End Sub
End Class
