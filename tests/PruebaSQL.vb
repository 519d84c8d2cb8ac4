
' Jobs 28, 37 and 38 through ServidorSQL, the SQL Server stand-in that tests/run.sh starts.
Public Class PruebaSQL
    ' App.config points the library's My.Settings at the stand-in; the tests use the same string.
    Private Shared ReadOnly sConexion As String = XDocument.Load(AppDomain.CurrentDomain.SetupInformation.ConfigurationFile).Descendants("value").Single().Value
    Private ReadOnly sql As New Operaciones_SQL

    <Fact>
    Public Sub TraeDataSetSQLRegresaLosRenglonesDeLaConsulta()
        ' Through the union, Edad comes back as Long, the NULL Saldo as DBNull and 1.5 as Double;
        ' ORDER BY Edad puts Beto first.
        Dim ds As DataSet = sql.TraeDataSetSQL("SELECT 'Ana' AS Nombre, 30 AS Edad, 1.5 AS Saldo UNION ALL SELECT 'Beto', 25, NULL ORDER BY Edad", sConexion)
        Dim dt As DataTable = ds.Tables(0)
        Assert.Equal("Beto,Ana", Nombres(dt))
        Assert.Equal(25L, dt.Rows(0)("Edad"))
        Assert.True(dt.Rows(0).IsNull("Saldo"))
        Assert.Equal(1.5, dt.Rows(1)("Saldo"))
        ' "@" is the no-error answer, so a successful result passes the usual error check.
        Assert.Equal("@", New Validaciones().Valida_Existencia_Errores(ds, 0))
    End Sub

    <Fact>
    Public Sub TraeDataSetSQLDevuelveLasFallasComoDatos()
        ' A syntax error is not thrown: it comes back as a one-row table with DsCancelado "0" and
        ' the driver's text.
        Dim fila As DataRow = sql.TraeDataSetSQL("SELEC 1", sConexion).Tables(0).Rows(0)
        Assert.Equal("0", fila("DsCancelado"))
        Assert.Contains("syntax error", CStr(fila("DsDescError")))
        ' Nothing listens on port 1: the open error surfaces when the query runs.
        Assert.Equal("0", sql.TraeDataSetSQL("SELECT 1", "SERVER=127.0.0.1,1;User ID=sa;PWD=prueba;Connect Timeout=1").Tables(0).Rows(0)("DsCancelado"))
    End Sub

    <Fact>
    Public Sub EjecutaQuerySQLDaElEscalarComoTexto()
        ' The scalar comes back as text in DsDescError, with "1" in DsCancelado: a COUNT over
        ' three rows gives "3".
        Dim fila As DataRow = sql.EjecutaQuerySQL("SELECT COUNT(*) FROM (SELECT 1 UNION ALL SELECT 2 UNION ALL SELECT 3)", sConexion).Tables(0).Rows(0)
        Assert.Equal("1", fila("DsCancelado"))
        Assert.Equal("3", fila("DsDescError"))
        ' A query with no rows gives "0", not an empty value.
        Assert.Equal("0", sql.EjecutaQuerySQL("SELECT 1 WHERE 1 = 0", sConexion).Tables(0).Rows(0)("DsDescError"))
        ' A scalar that is not a number is reported as a failure.
        Assert.Equal("0", sql.EjecutaQuerySQL("SELECT 'texto'", sConexion).Tables(0).Rows(0)("DsCancelado"))
        fila = sql.EjecutaQuerySQL("SELECT * FROM NoExiste", sConexion).Tables(0).Rows(0)
        Assert.Equal("0", fila("DsCancelado"))
        ' The failure text names the missing table.
        Assert.Contains("no such table: NoExiste", CStr(fila("DsDescError")))
    End Sub

    <Fact>
    Public Sub LasFallasDevuelvenLaConexion()
        ' With a pool of one connection, a connection kept after a failure leaves none for the next call.
        Dim sUnaConexion As String = sConexion & ";Max Pool Size=1;Connect Timeout=2;Application Name=UnaConexion"
        Assert.Equal("0", sql.TraeDataSetSQL("SELECT * FROM NoExiste", sUnaConexion).Tables(0).Rows(0)("DsCancelado"))
        ' SELECT NULL also fails as data, and the third call must still get the only connection.
        Assert.Equal("0", sql.EjecutaQuerySQL("SELECT NULL", sUnaConexion).Tables(0).Rows(0)("DsCancelado"))
        Assert.Equal("7", sql.EjecutaQuerySQL("SELECT 7", sUnaConexion).Tables(0).Rows(0)("DsDescError"))
    End Sub

    <Fact>
    Public Sub IngresarAccionEscribeLaAccionOAvisaDelError()
        ' IngresarAccion connects through the setting, which App.config points at the stand-in.
        Dim tipoAjustes As Type = GetType(FuncionesDebugeo).Assembly.GetType("FuncionesGenerales.My.MySettings")
        ' Reading the library's setting through reflection makes the test stop at once if it
        ' points anywhere but sConexion.
        Assert.Equal(sConexion, tipoAjustes.GetProperty("CadenaConexionDebugeo").GetValue(tipoAjustes.GetProperty("Default").GetValue(Nothing)))
        Dim debugeo As New FuncionesDebugeo
        ' The apostrophe checks that the text is written without breaking the SQL, and the Guid
        ' picks out this row from earlier runs.
        Dim sMensaje As String = "Pedido de O'Brien " & Guid.NewGuid().ToString()
        Assert.Equal("", debugeo.IngresarAccion("Pedidos", sMensaje))
        Dim filas As DataRow() = sql.TraeDataSetSQL("SELECT Etiqueta, Mensaje, Fecha, Hora FROM Acciones", sConexion).Tables(0).Select().Where(Function(r) CStr(r("Mensaje")) = sMensaje).ToArray()
        Assert.Single(filas)
        Assert.Equal("Pedidos", filas(0)("Etiqueta"))
        ' Fecha is stored as today's yyyyMMdd text and Hora as six digits.
        Assert.Equal(Date.Today.ToString("yyyyMMdd"), filas(0)("Fecha"))
        Assert.Matches("^[0-2][0-9][0-5][0-9][0-5][0-9]$", CStr(filas(0)("Hora")))

        ' Renaming the table makes the insert fail; Finally puts the name back so later runs find
        ' the table.
        Assert.Equal("1", sql.EjecutaQuerySQL("ALTER TABLE Acciones RENAME TO Acciones_Aparte", sConexion).Tables(0).Rows(0)("DsCancelado"))
        Try
            ' The failure comes back as the message text rather than as an exception.
            Assert.Contains("no such table: Acciones", debugeo.IngresarAccion("Pedidos", "sin tabla"))
        Finally
            sql.EjecutaQuerySQL("ALTER TABLE Acciones_Aparte RENAME TO Acciones", sConexion)
        End Try
    End Sub
End Class
