Imports System.Web.UI.WebControls

Public Class PruebaValidaciones
    Private ReadOnly valida As New Validaciones
    ''' <summary>
    ''' Each test gets fresh clients, so clearing rows or blanking fields here stays local.
    ''' </summary>
    Private ReadOnly ds As DataSet = CreaClientes()

    <Fact>
    Public Sub ExisteInfoEnDATASETAceptaIndiceONombre()
        ' The table can be named by name, by an index written as text, or by an integer index.
        Assert.True(valida.ExisteInfoEnDATASET(ds, "Clientes"))
        Assert.True(valida.ExisteInfoEnDATASET(ds, "0"))
        Assert.True(valida.ExisteInfoEnDATASET(ds, 1))
        Assert.False(valida.ExisteInfoEnDATASET(ds, "Proveedores"))
        ' Nothing and a DataSet with no tables both give False rather than throwing.
        Assert.False(valida.ExisteInfoEnDATASET(Nothing, 0))
        Assert.False(valida.ExisteInfoEnDATASET(New DataSet, 0))
        ds.Tables("Clientes").Rows.Clear()
        ' A table that exists but has no rows also counts as having no information.
        Assert.False(valida.ExisteInfoEnDATASET(ds, "Clientes"))
    End Sub

    <Fact>
    Public Sub VerificarSeleccionEnDATAGRIDBuscaAlMenosUnaMarca()
        Dim grid As GridView = CreaGrid(ds, False)
        ' With nothing checked the answer is False.
        Assert.False(valida.VerificarSeleccionEnDATAGRID(grid, 1, 1))
        Casilla(grid, 2).Checked = True
        Assert.True(valida.VerificarSeleccionEnDATAGRID(grid, 1, 1))
        ' With 3 as the last argument even the checked box is not found.
        Assert.False(valida.VerificarSeleccionEnDATAGRID(grid, 1, 3))
        Dim gridRadio As GridView = CreaGrid(ds, True)
        CType(gridRadio.Rows(0).Cells(1).Controls(1), RadioButton).Checked = True
        ' 2 reads the radio buttons.
        Assert.True(valida.VerificarSeleccionEnDATAGRID(gridRadio, 1, 2))
    End Sub

    <Fact>
    Public Sub VerificarSeleccionEnDATAGRID_VariosCuentaLasMarcas()
        Dim grid As GridView = CreaGrid(ds, False)
        ' With nothing checked the count is 0.
        Assert.Equal(0, valida.VerificarSeleccionEnDATAGRID_Varios(grid, 1, 1, True))
        Casilla(grid, 0).Checked = True
        Casilla(grid, 2).Checked = True
        ' Two checked boxes count 2.
        Assert.Equal(2, valida.VerificarSeleccionEnDATAGRID_Varios(grid, 1, 1, False))
        ' Asking for radio buttons in a check box grid gives -1, not a count.
        Assert.Equal(-1, valida.VerificarSeleccionEnDATAGRID_Varios(grid, 1, 2, True))
    End Sub

    <Fact>
    Public Sub VerificaExistenciaCampoPideValorEnElPrimerRenglon()
        ' Only the first row is looked at: Nombre is filled there, and so is table 0's Ciudad.
        Assert.True(valida.VerificaExistenciaCampo(ds, "Clientes", "Nombre"))
        Assert.True(valida.VerificaExistenciaCampo(ds, "0", "Ciudad"))
        ds.Tables("Clientes").Rows(0)("Nombre") = ""
        ' Empty text in the first row counts as missing.
        Assert.False(valida.VerificaExistenciaCampo(ds, "Clientes", "Nombre"))
        Assert.False(valida.VerificaExistenciaCampo(ds, "Clientes", "NoExiste"))
        Assert.False(valida.VerificaExistenciaCampo(ds, "Proveedores", "Nombre"))
    End Sub

    <Fact>
    Public Sub ValidaCantidadRevisaSusPasosEnOrden()
        ' The result is an array with the code first ("1" valid, "-1" rejected) and the message
        ' second, "--" when valid.
        Assert.Equal({"1", "--"}, valida.ValidaCantidad("12", True, True, True).Take(2))
        ' An empty amount has its own message by default; a fifth argument of False turns it into
        ' the general one.
        Assert.Equal("Debe Existir Cantidad", valida.ValidaCantidad("", True, True, True)(1))
        Assert.Equal("Cantidad Invalida", valida.ValidaCantidad("", True, True, True, False)(1))
        ' The first flag rejects zero, and with it False, "0" passes.
        Assert.Equal("Cantidad CERO Invalida", valida.ValidaCantidad("0", True, True, True)(1))
        Assert.Equal("1", valida.ValidaCantidad("0", False, True, True)(0))
        ' Letters make the amount invalid.
        Assert.Equal("Cantidad Invalida", valida.ValidaCantidad("12a", True, True, True)(1))
        Assert.Equal({"-1", "Cantidades Negativas Invalidas"}, valida.ValidaCantidad("-5", True, True, True).Take(2))
        ' A trailing minus is also taken as negative.
        Assert.Equal("Cantidades Negativas Invalidas", valida.ValidaCantidad("5-", True, True, True)(1))
        ' The second flag rejects negatives, and with it False, "-5" passes.
        Assert.Equal("1", valida.ValidaCantidad("-5", True, False, True)(0))
        ' The third flag rejects a decimal point, and with it False, "12.5" passes.
        Assert.Equal({"-1", "La Cantidad no debe tener Punto Decimal"}, valida.ValidaCantidad("12.5", True, True, True).Take(2))
        Assert.Equal("--", valida.ValidaCantidad("12.5", True, True, False)(1))
    End Sub

    <Fact>
    Public Sub Valida_Existencia_ErroresLeeElCampoDeError()
        ' Code "0" gives its text prefixed with "ERROR: ", and code "1" gives "@".
        Assert.Equal("ERROR: fallo", valida.Valida_Existencia_Errores(valida.CreaDataSetError("0", "fallo"), 0))
        Assert.Equal("@", valida.Valida_Existencia_Errores(valida.CreaDataSetError("1", "--"), 0))
        ' A table without DsCancelado gets this fixed message, while a DataSet with no tables
        ' gives "@".
        Assert.Equal("Operación NO Existosa. Sw no contiene Campo de Error (DSCANCELADO)", valida.Valida_Existencia_Errores(ds, 0))
        Assert.Equal("@", valida.Valida_Existencia_Errores(New DataSet, 0))
        ' A DataTable can belong to only one DataSet, so a copy is added, under a name of its own
        ' because table names in a DataSet must be unique.
        Dim dt As DataTable = valida.CreaDataSetError("0", "en la segunda").Tables(0)
        dt.TableName = "Errores"
        ds.Tables.Add(dt.Copy())
        ' The index picks the table to read: 2 is the one just added.
        Assert.Equal("ERROR: en la segunda", valida.Valida_Existencia_Errores(ds, 2))
    End Sub

    <Fact>
    Public Sub VerificaExistenciaCampoErrorAgregaElCampoDeError()
        ' The missing column is added with "1" in each row, which then reads as no error.
        Assert.Equal("1", valida.VerificaExistenciaCampoError(ds).Tables(0).Rows(0)("DsCancelado"))
        Assert.Equal("@", valida.Valida_Existencia_Errores(ds, 0))
        Dim ds_Vacio As New DataSet
        ds_Vacio.Tables.Add("Vacia").Columns.Add("A")
        ' A table with no rows still gets DsCancelado; a second call adds no duplicate, so the
        ' columns stay two.
        Assert.True(valida.VerificaExistenciaCampoError(ds_Vacio).Tables(0).Columns.Contains("DsCancelado"))
        Assert.Equal(2, valida.VerificaExistenciaCampoError(ds_Vacio).Tables(0).Columns.Count)
        ds_Vacio.Tables(0).Rows.Add("a", DBNull.Value)
        ' The new row has DBNull in DsCancelado, and the next call fills it with "1".
        Assert.Equal("1", valida.VerificaExistenciaCampoError(ds_Vacio).Tables(0).Rows(0)("DsCancelado"))
        ' Nothing gives a new DataSet with both error columns and no rows.
        Dim ds_Error As DataSet = valida.VerificaExistenciaCampoError(Nothing)
        Assert.Equal({"DsCancelado", "DsDescError"}, ds_Error.Tables(0).Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray())
        Assert.Equal(0, ds_Error.Tables(0).Rows.Count)
    End Sub

    <Fact>
    Public Sub CreaDataSetErrorArmaUnRenglonDeError()
        Dim ds_Error As DataSet = valida.CreaDataSetError("0", "No se pudo")
        Assert.Equal(1, ds_Error.Tables(0).Rows.Count)
        Assert.Equal("0", ds_Error.Tables(0).Rows(0)("DsCancelado"))
        Assert.Equal("No se pudo", ds_Error.Tables(0).Rows(0)("DsDescError"))
    End Sub

    <Fact>
    Public Sub Eliminar_Nulos_En_DatasetReemplazaSegunElTipo()
        Dim dt As DataTable = ds.Tables("Clientes")
        dt.Columns.Add("Llave", GetType(Long))
        dt.Columns.Add("Nivel", GetType(Byte))
        dt.Rows.Add(Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        ' Nulls are replaced by the column's type: text gets one space, Edad and the Byte Nivel
        ' get 0, Alta a fixed date, Seleccionado False, and the Long Llave stays null.
        valida.Eliminar_Nulos_En_Dataset(ds, "Clientes")
        Dim fila As DataRow = dt.Rows(3)
        Assert.Equal(" ", fila("Nombre"))
        Assert.Equal(0, fila("Edad"))
        Assert.Equal(New DateTime(1900, 1, 1), fila("Alta"))
        Assert.Equal(False, fila("Seleccionado"))
        Assert.True(fila.IsNull("Llave"))
        Assert.Equal(CByte(0), fila("Nivel"))
    End Sub

    <Fact>
    Public Sub ExisteElementoEnDataSetBuscaElValor()
        Assert.True(valida.ExisteElementoEnDataSet(ds, "Clientes", "Nombre", "Beto"))
        ' "25" matches Beto's Edad in the table named by index.
        Assert.True(valida.ExisteElementoEnDataSet(ds, "1", "Edad", "25"))
        Assert.False(valida.ExisteElementoEnDataSet(ds, "Clientes", "Nombre", "Nadie"))
        ds.Tables("Clientes").Rows(0)("Nombre") = DBNull.Value
        ' A DBNull in an earlier row does not stop the search.
        Assert.True(valida.ExisteElementoEnDataSet(ds, "Clientes", "Nombre", "Beto"))
    End Sub

    <Fact>
    Public Sub RetornaValorEnDataSetDaElValorDelPrimerRenglonQueCoincide()
        ' The answer is the return column of the first match: Edad 30 gives Ana, although Carla
        ' also matches.
        Assert.Equal("Ana", valida.RetornaValorEnDataSet(ds, "Clientes", "Edad", "30", "Nombre"))
        ' No match gives "--".
        Assert.Equal("--", valida.RetornaValorEnDataSet(ds, "1", "Edad", "99", "Nombre"))
        ' An unknown search column gives a message that names that column.
        Assert.Contains("NoExiste", valida.RetornaValorEnDataSet(ds, "Clientes", "NoExiste", "30", "Nombre"))
        ds.Tables("Clientes").Rows(0)("Nombre") = DBNull.Value
        ' The value comes back as text: Beto's Id is "2".
        Assert.Equal("2", valida.RetornaValorEnDataSet(ds, "Clientes", "Nombre", "Beto", "Id"))
    End Sub

    <Fact>
    Public Sub Valida_EmailRevisaLaForma()
        ' Dots, hyphens, domains in several parts and a bracketed IP are accepted; a domain
        ' without a dot or a name with a space fails.
        Assert.True(valida.Valida_Email("juan.perez-2@correo.com.mx"))
        Assert.True(valida.Valida_Email("ana@[127.0.0.1]"))
        Assert.False(valida.Valida_Email("juan@correo"))
        Assert.False(valida.Valida_Email("juan perez@correo.com"))
    End Sub

    <Fact>
    Public Sub Valida_UrlBuscaUnaDireccionEnElTexto()
        Assert.True(valida.Valida_Url("https://www.ejemplo.com.mx/ruta?a=1"))
        ' The address may sit inside other text, but it needs a scheme.
        Assert.True(valida.Valida_Url("visite http://ejemplo.org hoy"))
        Assert.False(valida.Valida_Url("www.ejemplo.com"))
    End Sub

    <Fact>
    Public Sub Valida_CaracteresEspecialesAceptaLetrasYDigitos()
        ' Accented letters and Ñ count as letters; a space, punctuation or empty text fails.
        Assert.True(valida.Valida_CaracteresEspeciales("Ñandú2024"))
        Assert.False(valida.Valida_CaracteresEspeciales("Hola Mundo"))
        Assert.False(valida.Valida_CaracteresEspeciales("a;b"))
        Assert.False(valida.Valida_CaracteresEspeciales(""))
    End Sub

    <Fact>
    Public Sub Valida_RFCAceptaPersonasYEmpresas()
        ' Three letters and six digits pass, and so do four letters, six digits and three
        ' characters; ABC12345 has one digit too few and the twelve-character one is one short.
        Assert.True(valida.Valida_RFC("ABC123456"))
        Assert.True(valida.Valida_RFC("ABCD123456XY1"))
        Assert.False(valida.Valida_RFC("ABC12345"))
        Assert.False(valida.Valida_RFC("ABCD123456XY"))
    End Sub

    <Fact>
    Public Sub ValidaFechaLeeDiaMesYAnio()
        ' The arguments are day, month and year: month 31 fails, 29 February passes only in a leap
        ' year, and non-numeric or empty parts fail.
        Assert.True(valida.ValidaFecha("31", "12", "2020"))
        Assert.True(valida.ValidaFecha("29", "2", "2024"))
        Assert.False(valida.ValidaFecha("12", "31", "2020"))
        Assert.False(valida.ValidaFecha("29", "2", "2023"))
        Assert.False(valida.ValidaFecha("a", "1", "2020"))
        Assert.False(valida.ValidaFecha("", "1", "2020"))
    End Sub

    <Fact>
    Public Sub Valida_FechasDaElCodigoDeCadaRegla()
        ' A single date is read as day/month/year, so month 13 fails with code "0".
        Assert.Equal({"1", "OK"}, valida.Valida_Fechas("31/12/2020").Take(2))
        Assert.Equal({"0", "Formato de Fecha Incorrecta"}, valida.Valida_Fechas("31/13/2020").Take(2))
        ' With two dates the codes are "0" for a bad first date, "-1" for a bad second one, "-2"
        ' when the first comes later and "-3" for equal dates.
        Assert.Equal({"1", "OK"}, valida.Valida_Fechas("01/02/2020", "02/02/2020", False).Take(2))
        Assert.Equal({"0", "Formato de la Primera Fecha Incorrecta"}, valida.Valida_Fechas("x", "02/02/2020", False).Take(2))
        Assert.Equal({"-1", "Formato de la Segunda Fecha Incorrecta"}, valida.Valida_Fechas("01/02/2020", "30/02/2020", False).Take(2))
        ' With True the order is checked: 02/02/2020 comes after 01/03/2019.
        Assert.Equal({"-2", "Primera Fecha es mayor a la Segunda Fecha"}, valida.Valida_Fechas("02/02/2020", "01/03/2019", True).Take(2))
        ' Dates are compared by value, not by text, so 01/02/2020 equals 1/2/2020; False rejects
        ' equal dates with "-3", and True accepts them.
        Assert.Equal({"-3", "Fecha iguales "}, valida.Valida_Fechas("01/02/2020", "1/2/2020", False).Take(2))
        Assert.Equal({"1", "OK"}, valida.Valida_Fechas("01/02/2020", "1/2/2020", True).Take(2))
    End Sub
End Class
