''' <summary>
''' Pins down the exact strings that Formateo returns, including the error texts it gives for bad or
''' missing input, by feeding in strings as a page would. One test covers ConvierteNumeroASTexto,
''' whose words match those in date format 5.
''' </summary>
Public Class PruebaFormateo
    Private ReadOnly formato As New Formateo

    <Fact>
    Public Sub FormatoHoraConYSinSegundos()
        Assert.Equal("09:30", formato.FormatoHora("0930", False))
        Assert.Equal("09:30", formato.FormatoHora("093015", False))
        Assert.Equal("09:30:15", formato.FormatoHora("093015", True))
        Assert.Equal("-", formato.FormatoHora("093", False))
        ' Asking for seconds from a four-digit time gives "-", while Nothing gives a separate
        ' error text.
        Assert.Equal("-", formato.FormatoHora("0930", True))
        Assert.Equal("Hora Erronea", formato.FormatoHora(Nothing, False))
    End Sub

    <Fact>
    Public Sub FormatoFechaEnSusOchoFormatos()
        ' The formats run from 1 to 8; format 8 puts the year first.
        Dim esperados As String() = {"20/12/2006", "20/Diciembre/2006", "Miercoles, 20/Diciembre/2006",
            "a los 20 días del Diciembre de 2006", "a los veinte días de Diciembre de dos mil seis",
            "20/Dic/2006", "a 20 de Diciembre de 2006", "2006/12/20"}
        For iFormato As Integer = 1 To 8
            Assert.Equal(esperados(iFormato - 1), formato.FormatoFecha("20061220", iFormato))
        Next
        ' The third argument replaces the "/" separator.
        Assert.Equal("20-12-2006", formato.FormatoFecha("20061220", 1, "-"))
        ' Day 1 reads "uno", and "veintiuno" stays whole because no "mil" follows it.
        Assert.Equal("a los uno días de Enero de dos mil veintiuno", formato.FormatoFecha("20210101", 5))
        Assert.Equal("a los treinta y uno días de Diciembre de mil novecientos noventa y nueve", formato.FormatoFecha("19991231", 5))
    End Sub

    <Fact>
    Public Sub FormatoFechaRechazaFechasMalasYFormatosDesconocidos()
        ' A wrong length, a day that does not exist and Nothing all give the same error; an
        ' unknown format gives a different one.
        Assert.Equal("Fecha Erronea", formato.FormatoFecha("2006122", 1))
        Assert.Equal("Fecha Erronea", formato.FormatoFecha("20060230", 1))
        Assert.Equal("Fecha Erronea", formato.FormatoFecha(Nothing, 1))
        Assert.Equal("Opción incorrecta", formato.FormatoFecha("20061220", 9))
    End Sub

    <Fact>
    Public Sub ConvierteNumeroASTextoSigueLasReglasDelEspanol()
        Dim funciones As New FuncionesEspecificas
        ' The cases cover each branch: 100 against 101, the shortened "un" before "mil", and
        ' singular against plural millions.
        Dim casos As New Dictionary(Of Long, String) From {
            {0, "cero"}, {1, "uno"}, {16, "dieciséis"}, {20, "veinte"}, {21, "veintiuno"}, {30, "treinta"},
            {45, "cuarenta y cinco"}, {100, "cien"}, {101, "ciento uno"}, {115, "ciento quince"},
            {500, "quinientos"}, {1000, "mil"}, {1999, "mil novecientos noventa y nueve"}, {2006, "dos mil seis"},
            {21000, "veintiún mil"}, {101000, "ciento un mil"}, {1000000, "un millón"},
            {2500000, "dos millones quinientos mil"}}
        For Each caso In casos
            Assert.Equal(caso.Value, funciones.ConvierteNumeroASTexto(caso.Key))
        Next
    End Sub

    <Fact>
    Public Sub FormatoPorcentajeAgrupaYPoneDecimales()
        ' Groups with commas, uses a period for decimals and appends " %".
        Assert.Equal("1,234,567.89 %", formato.FormatoPorcentaje("1234567.891", True, 2))
        ' Four requested decimals still print two here, and six below are rejected.
        Assert.Equal("5.50 %", formato.FormatoPorcentaje("5.5", True, 4))
        ' A comma is read as the decimal separator.
        Assert.Equal("12.50 %", formato.FormatoPorcentaje("12,5", True, 2))
        ' False drops the decimals without rounding: .78 does not raise 456.
        Assert.Equal("123,456 %", formato.FormatoPorcentaje("123456.78", False, 2))
        Assert.Equal("0.50 %", formato.FormatoPorcentaje(".5", True, 2))
        Assert.Equal("7.00 %", formato.FormatoPorcentaje("7", True, 2))
        Assert.Equal("Dato Invalido", formato.FormatoPorcentaje("12.3456", True, 6))
        Assert.Equal("Dato Invalido", formato.FormatoPorcentaje(Nothing, True, 2))
    End Sub

    <Fact>
    Public Sub FormatoPrecioPoneElSignoDePesos()
        Assert.Equal("$ 1,234.50", formato.FormatoPrecio("1234.5", True, 2))
        ' Decimals are cut, not rounded: .5678 with 3 gives .567.
        Assert.Equal("$ 1,234.567", formato.FormatoPrecio("1234.5678", True, 3))
        ' The minus sign comes after "$ ".
        Assert.Equal("$ -123,456", formato.FormatoPrecio("-123456", False, 2))
        Assert.Equal("Dato Invalido", formato.FormatoPrecio(Nothing, True, 2))
    End Sub

    <Fact>
    Public Sub FormatoCantidadAgrupaSinDecimales()
        ' The decimals are dropped without rounding: .89 leaves 567.
        Assert.Equal("1,234,567", formato.FormatoCantidad("1234567.89"))
        Assert.Equal("123,456", formato.FormatoCantidad("123456"))
        Assert.Equal("-123,456", formato.FormatoCantidad("-123456"))
        Assert.Equal("12", formato.FormatoCantidad("12"))
        Assert.Equal("Dato Invalido", formato.FormatoCantidad(Nothing))
    End Sub

    <Fact>
    Public Sub Cadena_to_DeletreoUneLasPiezasConGuion()
        ' Letters are upper-cased and digits spelt out; existing hyphens, even leading or trailing
        ' ones, are dropped and not doubled.
        Assert.Equal("A-B-UNO-DOS", formato.Cadena_to_Deletreo("ab12"))
        Assert.Equal("A-B-UNO-DOS", formato.Cadena_to_Deletreo("ab-12"))
        Assert.Equal("A-UNO", formato.Cadena_to_Deletreo("-a1"))
        Assert.Equal("CERO-NUEVE-Ñ", formato.Cadena_to_Deletreo("09ñ-"))
    End Sub

    <Fact>
    Public Sub Formato_Fecha_BaseDatosLeeDiaMesYAnio()
        ' The output is yyyymmdd; the month may be a number, a full name or a three-letter
        ' abbreviation in any case, separated by / or -.
        Assert.Equal("20061220", formato.Formato_Fecha_BaseDatos("20/12/2006"))
        Assert.Equal("20061220", formato.Formato_Fecha_BaseDatos("20/Diciembre/2006"))
        Assert.Equal("20060105", formato.Formato_Fecha_BaseDatos("05-ene-2006"))
        ' A one-digit day, a misspelt month or spaces as separators are rejected.
        Assert.Equal("Fecha Incorrecta", formato.Formato_Fecha_BaseDatos("1/12/2006"))
        Assert.Equal("Fecha Incorrecta", formato.Formato_Fecha_BaseDatos("20/Decembre/2006"))
        Assert.Equal("Fecha Incorrecta", formato.Formato_Fecha_BaseDatos("20 Diciembre 2006"))
        Assert.Equal("Fecha Incorrecta", formato.Formato_Fecha_BaseDatos(Nothing))
    End Sub

    <Fact>
    Public Sub Cadena_a_FormatoTituloPoneMayusculaACadaPalabra()
        ' Each word is capitalized and the rest lowered; a trailing space is kept.
        Assert.Equal("Juan De La Cruz", formato.Cadena_a_FormatoTitulo("JUAN de LA cruz"))
        Assert.Equal("Hola ", formato.Cadena_a_FormatoTitulo("hola "))
        Assert.Equal("", formato.Cadena_a_FormatoTitulo(""))
    End Sub

    <Fact>
    Public Sub Rellena_CadenaLlegaALaLongitudPedida()
        ' Pads on the right, or on the left when the fifth argument is True. The third argument
        ' writes &nbsp; for each padded space, and a longer input is returned whole.
        Assert.Equal("AB***", formato.Rellena_Cadena("AB", 5, False, "*"))
        Assert.Equal("000AB", formato.Rellena_Cadena("AB", 5, False, "0", True))
        Assert.Equal("AB   ", formato.Rellena_Cadena("AB", 5, False, " "))
        Assert.Equal("AB&nbsp;&nbsp;&nbsp;", formato.Rellena_Cadena("AB", 5, True, " "))
        Assert.Equal("ABCDEF", formato.Rellena_Cadena("ABCDEF", 5, False, "*"))
    End Sub

    <Fact>
    Public Sub Formatea_FichaHistoricaCambiaArrobasYSaltos()
        Assert.Equal("Hola Mundo", formato.Formatea_FichaHistorica("Hola@Mundo", False))
        ' A single @ becomes a space, "@@|" becomes "@ ", and "@@" between letters becomes three
        ' spaces.
        Assert.Equal("Linea@ Otra", formato.Formatea_FichaHistorica("Linea@@|Otra", False))
        Assert.Equal("Linea@ ", formato.Formatea_FichaHistorica("Linea@@|", False))
        Assert.Equal("a   b", formato.Formatea_FichaHistorica("a@@b", False))
        ' With True a line feed becomes <br>; a carriage return is simply dropped.
        Assert.Equal("a<br>bc", formato.Formatea_FichaHistorica("a" & vbLf & "bc", True))
        Assert.Equal("abc", formato.Formatea_FichaHistorica("a" & vbCr & "bc", False))
        Assert.Equal("A", formato.Formatea_FichaHistorica("A", False))
        Assert.Equal("x ", formato.Formatea_FichaHistorica("x@", False))
        Assert.Equal("", formato.Formatea_FichaHistorica("", False))
    End Sub

    <Fact>
    Public Sub Quita_AcentosDejaLasVocalesSinAcento()
        ' Acute, grave, circumflex and diaeresis marks are removed from vowels in both cases,
        ' while ñ is kept.
        Assert.Equal("Cancion AEIOU aeiou u ñ", formato.Quita_Acentos("Canción ÁÉÍÓÚ àêïôù ü ñ"))
    End Sub

    <Fact>
    Public Sub Redondea_CantidadMiraElDigitoSiguiente()
        ' Rounds half up on the digit after the cut, looking at that digit only: 12.3449 stays
        ' 12.34.
        Assert.Equal("12.35", formato.Redondea_Cantidad("12.345", 2))
        Assert.Equal("12.34", formato.Redondea_Cantidad("12.3449", 2))
        ' A carry runs through the digits: 12.995 becomes 13.00, and negatives round away from
        ' zero.
        Assert.Equal("13.00", formato.Redondea_Cantidad("12.995", 2))
        Assert.Equal("1.05", formato.Redondea_Cantidad("1.045", 2))
        Assert.Equal("1.50", formato.Redondea_Cantidad("1.5", 2))
        Assert.Equal("7.00", formato.Redondea_Cantidad("7", 2))
        Assert.Equal("-12.3", formato.Redondea_Cantidad("-12.3", 1))
        Assert.Equal("-13.00", formato.Redondea_Cantidad("-12.995", 2))
        Assert.Equal("-0.4", formato.Redondea_Cantidad("-0.35", 1))
        ' With zero decimals the point is left at the end.
        Assert.Equal("13.", formato.Redondea_Cantidad("12.5", 0))
    End Sub

    <Fact>
    Public Sub EliminaSimbolosSQLQuitaPalabrasYSimbolos()
        ' SQL words are removed in any case and the rest lowered; the semicolon is dropped and
        ' each bracket is wrapped in brackets.
        Assert.Equal(" * from [[]a[]] ", formato.EliminaSimbolosSQL("Select * FROM [a]; DROP", False))
        ' True keeps @ and - and drops the quote; False drops them.
        Assert.Equal("ana-b@x.com", formato.EliminaSimbolosSQL("Ana-B@x.com'", True))
        Assert.Equal("anabx.com", formato.EliminaSimbolosSQL("Ana-B@x.com", False))
        ' Words are removed even inside other words.
        Assert.Equal("ion", formato.EliminaSimbolosSQL("Selection", False))
        ' DROP is removed before the scan for Select, so the two halves joined again are removed
        ' as well.
        Assert.Equal(" * from t", formato.EliminaSimbolosSQL("SelDROPect * from t", False))
        Assert.Equal("  ", formato.EliminaSimbolosSQL("  ", False))
    End Sub
End Class
