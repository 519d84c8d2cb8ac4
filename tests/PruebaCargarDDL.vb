Imports System.Web.UI.WebControls

Public Class PruebaCargarDDL
    ''' <summary>
    ''' xUnit makes a new instance for each test, so every test starts with an empty list and a
    ''' fresh loader.
    ''' </summary>
    Private ReadOnly cargar As New CargarDDL
    Private ReadOnly ddl As New DropDownList

    Private Function Textos() As String()
        Return ddl.Items.Cast(Of ListItem).Select(Function(i) i.Text).ToArray()
    End Function

    Private Function Valores() As String()
        Return ddl.Items.Cast(Of ListItem).Select(Function(i) i.Value).ToArray()
    End Function

    <Fact>
    Public Sub LlenarDDLParaBuscarTomaLasColumnasVisiblesConTituloYOrden()
        Dim grid As New GridView
        grid.Columns.Add(New BoundField With {.HeaderText = "Nombre", .SortExpression = "Nombre"})
        grid.Columns.Add(New BoundField With {.HeaderText = "Oculta", .SortExpression = "Oculta", .Visible = False})
        grid.Columns.Add(New BoundField With {.HeaderText = "Sin orden"})
        grid.Columns.Add(New BoundField With {.SortExpression = "SinTitulo"})
        grid.Columns.Add(New BoundField With {.HeaderText = "Edad", .SortExpression = "Edad"})
        ' A stale item shows that the list is cleared before it is filled.
        ddl.Items.Add("viejo")
        cargar.LlenarDDLParaBuscar(ddl, grid)
        Assert.Equal({"--Todos--", "Nombre", "Edad"}, Textos())
        Assert.Equal({"--Todos--", "Nombre", "Edad"}, Valores())
    End Sub

    <Fact>
    Public Sub LlenarDDL_MinutoDa60MinutosYElMensaje()
        cargar.LlenarDDL_Minuto(ddl, True, True, "Elija")
        ' Sixty minutes plus the prompt, which goes last with value "0".
        Assert.Equal(61, ddl.Items.Count)
        Assert.Equal("01 Minutos", ddl.Items(0).Text)
        Assert.Equal("60 Minutos", ddl.Items(59).Value)
        Assert.Equal("Elija", ddl.Items(60).Text)
        Assert.Equal("0", ddl.Items(60).Value)
        ' The call returns the list it filled. With both flags False there is no "Minutos" suffix
        ' and no prompt, leaving exactly 60 items.
        Assert.Same(ddl, cargar.LlenarDDL_Minuto(ddl, False, False, ""))
        Assert.Equal({"01", "02"}, Textos().Take(2).ToArray())
        Assert.Equal(60, ddl.Items.Count)
    End Sub

    <Fact>
    Public Sub LlenarDDL_HorasEn24HorasConMediasHoras()
        cargar.LlenarDDL_Horas(ddl, True, True, True, False, "")
        ' 24 hours times two half hours; values are hhmm with no colon.
        Assert.Equal(48, ddl.Items.Count)
        Assert.Equal({"00:00 Horas", "00:30 Horas", "01:00 Horas"}, Textos().Take(3).ToArray())
        Assert.Equal({"0000", "0030", "0100"}, Valores().Take(3).ToArray())
        Assert.Equal("23:30 Horas", ddl.Items(47).Text)
    End Sub

    <Fact>
    Public Sub LlenarDDL_HorasAmPmSinTituloDejaFueraLasDeLaTarde()
        cargar.LlenarDDL_Horas(ddl, False, False, False, True, "Hora")
        ' Only hours 01 to 12 appear, followed by the prompt.
        Assert.Equal({"01", "02", "03", "04", "05", "06", "07", "08", "09", "10", "11", "12", "Hora"}, Textos())
        ' The labels use a twelve-hour clock while the values keep 00 to 23: midnight is "12 AM"
        ' with value "00", and noon is "12 PM" with value "12".
        cargar.LlenarDDL_Horas(ddl, False, False, True, False, "")
        Assert.Equal({"12 AM", "01 AM"}, Textos().Take(2).ToArray())
        Assert.Equal({"00", "01"}, Valores().Take(2).ToArray())
        Assert.Equal({"11 AM", "12 PM", "01 PM"}, Textos().Skip(11).Take(3).ToArray())
        Assert.Equal("12", ddl.Items(12).Value)
        Assert.Equal("11 PM", ddl.Items(23).Text)
        Assert.Equal("23", ddl.Items(23).Value)
    End Sub

    <Fact>
    Public Sub Llenar_HorasConSoloCeroMinutosOmiteLasMediasHoras()
        ' The six-argument overload without half hours gives 24 entries, each ending in :00.
        cargar.LlenarDDL_Horas(ddl, True, False, True, False, False, "")
        Assert.Equal(24, ddl.Items.Count)
        Assert.Equal("00:00", ddl.Items(0).Text)
        Assert.Equal("2300", ddl.Items(23).Value)
        ' With these flags the text drops the minutes and equals the value, "00".
        cargar.Llenar_Horas(ddl, True, False, False, False, False, "")
        Assert.Equal("00", ddl.Items(0).Text)
        Assert.Equal("00", ddl.Items(0).Value)
    End Sub

    <Fact>
    Public Sub LlenarDDL_Dia_ActualVaDelDiaAlFinDeMes()
        ' February 2024 is a leap year: 29 days plus the prompt makes 30 items.
        cargar.LlenarDDL_Dia_Actual(ddl, False, 2, 2024, True, "Día")
        Assert.Equal(30, ddl.Items.Count)
        Assert.Equal("01", ddl.Items(0).Text)
        Assert.Equal("29", ddl.Items(28).Value)
        cargar.LlenarDDL_Dia_Actual(ddl, False, 2, 2023, False, "")
        Assert.Equal("28", ddl.Items(ddl.Items.Count - 1).Text)
        ' True takes the current month, so the list runs from today to the last day of this month
        ' and depends on the clock.
        cargar.LlenarDDL_Dia_Actual(ddl, True, 0, 0, False, "")
        Assert.Equal(Now.Day.ToString("00"), ddl.Items(0).Text)
        Assert.Equal(DateTime.DaysInMonth(Now.Year, Now.Month).ToString("00"), ddl.Items(ddl.Items.Count - 1).Text)
    End Sub

    <Fact>
    Public Sub LlenarDDL_DiaDa31Dias()
        cargar.LlenarDDL_Dia(ddl, True, "Día")
        ' 31 days plus the prompt, whose value is "0".
        Assert.Equal(32, ddl.Items.Count)
        Assert.Equal("01", ddl.Items(0).Text)
        Assert.Equal("31", ddl.Items(30).Value)
        Assert.Equal("0", ddl.Items(31).Value)
    End Sub

    <Fact>
    Public Sub LlenarDDL_MesEnSusCincoFormatos()
        Dim esperados As String() = {"01", "Ene", "ENE", "Enero", "ENERO"}
        ' Every format changes only the text; the value of January stays "01".
        For iFormato As Integer = 1 To 5
            cargar.LlenarDDL_Mes(ddl, iFormato, False, "")
            Assert.Equal(12, ddl.Items.Count)
            Assert.Equal(esperados(iFormato - 1), ddl.Items(0).Text)
            Assert.Equal("01", ddl.Items(0).Value)
        Next
        cargar.LlenarDDL_Mes(ddl, 4, True, "Mes")
        ' Skip(8) starts at September, and the prompt follows December.
        Assert.Equal({"Septiembre", "Octubre", "Noviembre", "Diciembre", "Mes"}, Textos().Skip(8).ToArray())
        Assert.Equal("12", ddl.Items(11).Value)
    End Sub

    <Fact>
    Public Sub LlenarDDL_AnioVaDelInicioAlActualMasN()
        Dim iActual As Integer = Now.Year
        ' Starting two years back with 1 extra year gives four years and then the prompt.
        cargar.LlenarDDL_Anio(ddl, iActual - 2, 1, True, "Año")
        Assert.Equal({(iActual - 2).ToString(), (iActual - 1).ToString(), iActual.ToString(), (iActual + 1).ToString(), "Año"}, Textos())
        ' A start after the current year leaves a single message item with value "0" in place of
        ' the years.
        cargar.LlenarDDL_Anio(ddl, iActual + 1, 5, True, "Año")
        Assert.Equal({"Año Inicial supera la Fecha actual"}, Textos())
        Assert.Equal("0", ddl.Items(0).Value)
    End Sub
End Class
