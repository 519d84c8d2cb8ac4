Public Class Formateo
    ''' <summary>
    ''' Expects "HHMM" or "HHMMSS" with no separators; characters past those are ignored. "0930"
    ''' gives "09:30" and "093015" with seconds gives "09:30:15". Too short returns "-"; Nothing
    ''' returns "Hora Erronea".
    ''' </summary>
    Public Function FormatoHora(ByVal str_Hora As String, ByVal bl_SiSegundos As Boolean) As String
        'Cadena con hora que llega a la funcion
        Dim str_Minutos As String
        Dim str_Horas As String
        Dim str_Segundos As String
        Try
            If str_Hora.Length < 4 Then
                FormatoHora = "-"
                Exit Function
            End If
            str_Horas = Mid(str_Hora, 1, 2)
            str_Minutos = Mid(str_Hora, 3, 2)
            If bl_SiSegundos = False Then
                FormatoHora = str_Horas & ":" & str_Minutos
                Exit Function
            End If
            ' Seconds requested but missing also returns "-", never a partial time.
            If str_Hora.Length < 6 Then
                FormatoHora = "-"
                Exit Function
            End If
            str_Segundos = Mid(str_Hora, 5, 2)
            FormatoHora = str_Horas & ":" & str_Minutos & ":" & str_Segundos
        Catch exc As Exception
            FormatoHora = "Hora Erronea"
        End Try
    End Function
    ''' <summary>
    ''' Uses "/" as separator.
    ''' </summary>
    Public Function FormatoFecha(ByVal str_Fecha As String, ByVal int_TipoFormato As Integer) As String
        Return Funcion_FormatoFecha(str_Fecha, int_TipoFormato, "/")
    End Function
    Public Function FormatoFecha(ByVal str_Fecha As String, ByVal int_TipoFormato As Integer, ByVal str_CaracterSeparador As String) As String
        Return Funcion_FormatoFecha(str_Fecha, int_TipoFormato, str_CaracterSeparador)
    End Function
    ''' <summary>
    ''' Expects "yyyymmdd" with no separators: "20061220" with format 1 gives "20/12/2006". The
    ''' separator is used only by formats 1, 2, 3, 6 and 8.
    ''' </summary>
    Private Function Funcion_FormatoFecha(ByVal str_Fecha As String, ByVal int_TipoFormato As Integer, ByVal str_CaracterSeparador As String) As String
        'Cadena con fecha que llega a la funcion
        Dim str_dia As String
        Dim str_mes As String
        Dim str_ano As String
        Dim str_mes_letra As String
        Dim str_mes_CortoLetra As String
        Dim str_Dia_Letra As String
        Dim num_dia As Integer
        Dim str_salida As String
        Dim funciones As New FuncionesEspecificas
        Try
            If str_Fecha.Length < 8 Then
                Funcion_FormatoFecha = "Fecha Erronea"
                Exit Function
            End If
            str_dia = Mid(str_Fecha, 7, 2)
            str_mes = Mid(str_Fecha, 5, 2)
            str_ano = Mid(str_Fecha, 1, 4)


            Select Case str_mes
                Case "01"
                    str_mes_letra = "Enero"
                    str_mes_CortoLetra = "Ene"
                Case "02"
                    str_mes_letra = "Febrero"
                    str_mes_CortoLetra = "Feb"
                Case "03"
                    str_mes_letra = "Marzo"
                    str_mes_CortoLetra = "Mar"
                Case "04"
                    str_mes_letra = "Abril"
                    str_mes_CortoLetra = "Abr"
                Case "05"
                    str_mes_letra = "Mayo"
                    str_mes_CortoLetra = "May"
                Case "06"
                    str_mes_letra = "Junio"
                    str_mes_CortoLetra = "Jun"
                Case "07"
                    str_mes_letra = "Julio"
                    str_mes_CortoLetra = "Jul"
                Case "08"
                    str_mes_letra = "Agosto"
                    str_mes_CortoLetra = "Ago"
                Case "09"
                    str_mes_letra = "Septiembre"
                    str_mes_CortoLetra = "Sep"
                Case "10"
                    str_mes_letra = "Octubre"
                    str_mes_CortoLetra = "Oct"
                Case "11"
                    str_mes_letra = "Noviembre"
                    str_mes_CortoLetra = "Nov"
                Case "12"
                    str_mes_letra = "Diciembre"
                    str_mes_CortoLetra = "Dic"
            End Select

            ' CDate parses this day/month/year text under the current culture. The weekday is
            ' computed for every format, so a date that does not exist, such as "20060230",
            ' returns "Fecha Erronea" even for formats that never show the weekday.
            num_dia = Weekday(CDate(str_dia & "/" & str_mes & "/" & str_ano), FirstDayOfWeek.Sunday)

            Select Case num_dia
                Case 1
                    str_Dia_Letra = "Domingo"
                Case 2
                    str_Dia_Letra = "Lunes"
                Case 3
                    str_Dia_Letra = "Martes"
                Case 4
                    str_Dia_Letra = "Miercoles"
                Case 5
                    str_Dia_Letra = "Jueves"
                Case 6
                    str_Dia_Letra = "Viernes"
                Case 7
                    str_Dia_Letra = "Sabado"
            End Select

            Select Case int_TipoFormato
                Case 1
                    'Formato normal: 20/12/2006
                    str_salida = str_dia & str_CaracterSeparador & str_mes & str_CaracterSeparador & str_ano
                Case 2
                    'Formato: 20/Diciembre/2006
                    str_salida = str_dia & str_CaracterSeparador & str_mes_letra & str_CaracterSeparador & str_ano
                Case 3
                    'Formato: Miercoles, 20/Diciembre/2006
                    str_salida = str_Dia_Letra & ", " & str_dia & str_CaracterSeparador & str_mes_letra & str_CaracterSeparador & str_ano
                Case 4
                    'Formato: a los 20 días del Diciembre de 2006
                    str_salida = "a los " & str_dia & " días del " & str_mes_letra & " de " & str_ano
                Case 5
                    'Llamada: msgbox funcion_formatofecha("20061223",5)
                    'Resultado: a los veinte días de Diciembre de dos mil seis

                    str_salida = "a los " & funciones.ConvierteNumeroASTexto(Val(str_dia)) & " días de " & str_mes_letra & " de " & funciones.ConvierteNumeroASTexto(Val(str_ano))
                Case 6
                    'Formato: 20/Dic/2006
                    str_salida = str_dia & str_CaracterSeparador & str_mes_CortoLetra & str_CaracterSeparador & str_ano
                Case 7
                    'Para documentos legales Ej: Firme en constancia de lo anterior, a 20 de diciembre de 2006.
                    str_salida = "a " & str_dia & " de " & str_mes_letra & " de " & str_ano
                Case 8
                    'Formato: 2019/01/30
                    str_salida = str_ano & str_CaracterSeparador & str_mes & str_CaracterSeparador & str_dia
                Case Else
                    str_salida = "Opción incorrecta"
            End Select
            Funcion_FormatoFecha = str_salida
        Catch exc As Exception
            Funcion_FormatoFecha = "Fecha Erronea"
        End Try
    End Function
    ''' <summary>
    ''' Formats a numeric string as a percentage with commas between thousands groups and a period
    ''' before the decimals, whichever separator the input used. Nothing as input raises inside the
    ''' Try and returns "Dato Invalido".
    ''' </summary>
    Public Function FormatoPorcentaje(ByVal str_Porcentaje As String, ByVal bl_Decimal As Boolean, ByVal int_Digitos As Integer) As String
        ' Funcion para separar un numero largo en millares , millones etc...
        ' 11111222221111223333.2345
        ' 111.112.222.211.112.233,33

        'Separa string 392827,23
        Dim str_PorcDecimales() As String
        Dim num_coma As Integer
        Dim longitud As Integer
        Dim numero_partes As Integer
        Dim double_cociente As Double
        Dim str_temporal_parte As String
        Dim num_parte As Integer
        Dim num_letras_sobrantes As Integer

        Try

            ' si viene con puntos en vez de comas; sustituyo y hago un split adaptado a la coma
            ' tenemos que verificar cual de los dos es primero.
            num_coma = str_Porcentaje.IndexOf(",")
            ' A comma after the first character makes the comma the decimal separator; otherwise
            ' the period is. A comma in position 0 falls through to the period split.
            If num_coma > 0 Then
                str_PorcDecimales = str_Porcentaje.Split(",")
            Else
                str_PorcDecimales = str_Porcentaje.Split(".")
            End If

            ' hago el split de los decimales en espera de tratar los millares
            str_Porcentaje = str_PorcDecimales(0)


            ' miro la longitud de la aprte entera para calcular millones/millares/centenas
            longitud = str_Porcentaje.Length

            ' averiguo por division entera cuantos grupos hay
            double_cociente = longitud / 3
            ' miro si hay algun caracter sobrante (1 cifra si es el millon)
            numero_partes = Math.Floor(double_cociente)
            ' hay algun caracter sobrante, redimensiono array para que quepa otro elemento
            Dim str_Porcent_solo(numero_partes) As String

            ' num_letras_sobrantes is the length of the leading group, 0 to 2. "1234567" has
            ' length 7, 2 full groups and 1 leading digit, so the array holds "1", "234", "567"
            ' and the result is "1,234,567".
            num_letras_sobrantes = longitud - (numero_partes * 3)

            ' empiezo split
            If numero_partes > 0 Then
                For num_parte = 0 To numero_partes
                    If num_parte = 0 Then
                        ' The leading group is empty when the length is a multiple of 3; "123456"
                        ' gives "", "123", "456".
                        str_Porcent_solo(num_parte) = str_Porcentaje.Substring(0, num_letras_sobrantes)
                    Else
                        str_Porcent_solo(num_parte) = str_Porcentaje.Substring(num_letras_sobrantes, 3)
                        num_letras_sobrantes = num_letras_sobrantes + 3
                    End If
                Next
                ' para cada parte de 3 en 3 concateno poniendo comas
                For num_parte = 0 To numero_partes
                    If num_parte = 0 Then
                        str_temporal_parte = str_Porcent_solo(num_parte)
                    ElseIf str_temporal_parte = "-" Or str_temporal_parte.Trim.Length = 0 Then
                        str_temporal_parte = str_temporal_parte & str_Porcent_solo(num_parte)
                    Else
                        str_temporal_parte = str_temporal_parte & "," & str_Porcent_solo(num_parte)
                    End If
                Next
            Else
                ' Integer parts of up to 2 digits are not grouped; an empty one, as in ".5",
                ' becomes "0".
                If str_Porcentaje.Length = 0 Then
                    str_Porcentaje = "0"
                End If

                str_temporal_parte = str_Porcentaje
            End If

            ' quito las comas del principio si hubiera
            str_temporal_parte = str_temporal_parte.TrimStart(",")

            ' Si la primera perte no tiene decimales no ponemos coma
            ' si sí decimales pero menos de 3 pongo la coma y puntos suspensivos 555,555...
            ' si la segunda parte tiene menos de un decimal pongo el cero que hace falta.
            If str_PorcDecimales.Length = 2 Then
                If str_PorcDecimales(1).Length > 2 Then
                    If bl_Decimal Then
                        ' More than 2 decimals are cut to int_Digitos, not rounded: "12.3456" with
                        ' 3 gives "12.345 %". An int_Digitos above the number of decimals present
                        ' makes Substring throw and returns "Dato Invalido".
                        str_temporal_parte = str_temporal_parte & "." & str_PorcDecimales(1).Substring(0, int_Digitos) & " %"
                    Else
                        str_temporal_parte = str_temporal_parte & " %"
                    End If
                Else
                    ' With 2 decimals or fewer int_Digitos is ignored and the decimals are padded
                    ' to two: "5.5" gives "5.50 %".
                    If bl_Decimal Then
                        If str_PorcDecimales(1).Length = 0 Then
                            str_temporal_parte = str_temporal_parte & "." & str_PorcDecimales(1) & "00" & " %"
                        ElseIf str_PorcDecimales(1).Length = 1 Then
                            str_temporal_parte = str_temporal_parte & "." & str_PorcDecimales(1) & "0" & " %"
                        Else
                            str_temporal_parte = str_temporal_parte & "." & str_PorcDecimales(1) & " %"
                        End If
                    Else
                        str_temporal_parte = str_temporal_parte & " %"
                    End If
                End If
            Else
                If bl_Decimal Then
                    str_temporal_parte = str_temporal_parte & ".00" & " %"
                Else
                    str_temporal_parte = str_temporal_parte & " %"
                End If
            End If

            ' returna el porcentaje que hay que meter en la pantalla
            FormatoPorcentaje = str_temporal_parte

        Catch exc As Exception
            FormatoPorcentaje = "Dato Invalido"
        End Try
    End Function
    ''' <summary>
    ''' Same grouping, separator and decimal rules as FormatoPorcentaje, with "$ " in front instead
    ''' of " %" behind: "1234.5" with decimals gives "$ 1,234.50".
    ''' </summary>
    Public Function FormatoPrecio(ByVal str_Precio As String, ByVal bl_Decimal As Boolean, ByVal int_Digitos As Integer) As String
        ' Funcion para separar un numero largo en millares , millones etc...
        ' 11111222221111223333.2345
        ' 111.112.222.211.112.233,33

        'Separa string 392827,23
        Dim str_PrecioDecimales() As String
        Dim num_coma As Integer
        Dim longitud As Integer
        Dim numero_partes As Integer
        Dim double_cociente As Double
        Dim str_temporal_parte As String
        Dim num_parte As Integer
        Dim num_letras_sobrantes As Integer

        Try

            ' si viene con puntos en vez de comas; sustituyo y hago un split adaptado a la coma
            ' tenemos que verificar cual de los dos es primero.
            num_coma = str_Precio.IndexOf(",")
            If num_coma > 0 Then
                str_PrecioDecimales = str_Precio.Split(",")
            Else
                str_PrecioDecimales = str_Precio.Split(".")
            End If

            ' hago el split de los decimales en espera de tratar los millares
            str_Precio = str_PrecioDecimales(0)


            ' miro la longitud de la aprte entera para calcular millones/millares/centenas
            longitud = str_Precio.Length

            ' averiguo por division entera cuantos grupos hay
            double_cociente = longitud / 3
            ' miro si hay algun caracter sobrante (1 cifra si es el millon)
            numero_partes = Math.Floor(double_cociente)
            ' hay algun caracter sobrante, redimensiono array para que quepa otro elemento
            Dim str_Precio_solo(numero_partes) As String

            num_letras_sobrantes = longitud - (numero_partes * 3)

            ' empiezo split
            If numero_partes > 0 Then
                For num_parte = 0 To numero_partes
                    If num_parte = 0 Then
                        str_Precio_solo(num_parte) = str_Precio.Substring(0, num_letras_sobrantes)
                    Else
                        str_Precio_solo(num_parte) = str_Precio.Substring(num_letras_sobrantes, 3)
                        num_letras_sobrantes = num_letras_sobrantes + 3
                    End If
                Next
                ' para cada parte de 3 en 3 concateno poniendo comas
                For num_parte = 0 To numero_partes
                    If num_parte = 0 Then
                        str_temporal_parte = str_Precio_solo(num_parte)
                    ElseIf str_temporal_parte = "-" Or str_temporal_parte.Trim.Length = 0 Then
                        str_temporal_parte = str_temporal_parte & str_Precio_solo(num_parte)
                    Else
                        str_temporal_parte = str_temporal_parte & "," & str_Precio_solo(num_parte)
                    End If
                Next
            Else
                If str_Precio.Length = 0 Then
                    str_Precio = "0"
                End If

                str_temporal_parte = str_Precio
            End If

            ' quito las comas del principio si hubiera
            str_temporal_parte = str_temporal_parte.TrimStart(",")

            ' Si la primera perte no tiene decimales no ponemos coma
            ' si sí decimales pero menos de 3 pongo la coma y puntos suspensivos 555,555...
            ' si la segunda parte tiene menos de un decimal pongo el cero que hace falta.
            If str_PrecioDecimales.Length = 2 Then
                If str_PrecioDecimales(1).Length > 2 Then
                    If bl_Decimal Then
                        ' Cut to int_Digitos without rounding; the same Substring limit applies.
                        str_temporal_parte = "$ " & str_temporal_parte & "." & str_PrecioDecimales(1).Substring(0, int_Digitos)
                    Else
                        str_temporal_parte = "$ " & str_temporal_parte
                    End If
                Else
                    If bl_Decimal Then
                        If str_PrecioDecimales(1).Length = 0 Then
                            str_temporal_parte = "$ " & str_temporal_parte & "." & str_PrecioDecimales(1) & "00"
                        ElseIf str_PrecioDecimales(1).Length = 1 Then
                            str_temporal_parte = "$ " & str_temporal_parte & "." & str_PrecioDecimales(1) & "0"
                        Else
                            str_temporal_parte = "$ " & str_temporal_parte & "." & str_PrecioDecimales(1)
                        End If
                    Else
                        str_temporal_parte = "$ " & str_temporal_parte
                    End If
                End If
            Else
                If bl_Decimal Then
                    str_temporal_parte = "$ " & str_temporal_parte & ".00"
                Else
                    str_temporal_parte = "$ " & str_temporal_parte
                End If
            End If

            ' returna el precio que hay que meter en la pantalla
            FormatoPrecio = str_temporal_parte

        Catch exc As Exception
            FormatoPrecio = "Dato Invalido"
        End Try
    End Function
    ''' <summary>
    ''' Groups the integer part with commas like FormatoPorcentaje but never returns decimals; an
    ''' empty input stays empty.
    ''' </summary>
    Public Function FormatoCantidad(ByVal str_Cantidad As String) As String
        ' Funcion para separar un numero largo en millares , millones etc...
        ' 11111222221111223333.2345
        ' 111.112.222.211.112.233,33

        'Separa string 392827,23
        Dim str_CantidadDecimales() As String
        Dim num_coma As Integer
        Dim longitud As Integer
        Dim numero_partes As Integer
        Dim double_cociente As Double
        Dim str_temporal_parte As String
        Dim num_parte As Integer
        Dim num_letras_sobrantes As Integer

        Try

            ' si viene con puntos en vez de comas; sustituyo y hago un split adaptado a la coma
            ' tenemos que verificar cual de los dos es primero.
            num_coma = str_Cantidad.IndexOf(",")
            If num_coma > 0 Then
                str_CantidadDecimales = str_Cantidad.Split(",")
            Else
                str_CantidadDecimales = str_Cantidad.Split(".")
            End If

            ' hago el split de los decimales en espera de tratar los millares
            str_Cantidad = str_CantidadDecimales(0)


            ' miro la longitud de la aprte entera para calcular millones/millares/centenas
            longitud = str_Cantidad.Length

            ' averiguo por division entera cuantos grupos hay
            double_cociente = longitud / 3
            ' miro si hay algun caracter sobrante (1 cifra si es el millon)
            numero_partes = Math.Floor(double_cociente)
            ' hay algun caracter sobrante, redimensiono array para que quepa otro elemento
            Dim str_Cantidad_solo(numero_partes) As String

            num_letras_sobrantes = longitud - (numero_partes * 3)

            ' empiezo split
            If numero_partes > 0 Then
                For num_parte = 0 To numero_partes
                    If num_parte = 0 Then
                        str_Cantidad_solo(num_parte) = str_Cantidad.Substring(0, num_letras_sobrantes)
                    Else
                        str_Cantidad_solo(num_parte) = str_Cantidad.Substring(num_letras_sobrantes, 3)
                        num_letras_sobrantes = num_letras_sobrantes + 3
                    End If
                Next
                ' para cada parte de 3 en 3 concateno poniendo comas
                For num_parte = 0 To numero_partes
                    ' A leading group that is empty or only the minus sign gets no comma after it,
                    ' so "123456" gives "123,456" and "-123456" gives "-123,456".
                    If num_parte = 0 Then
                        str_temporal_parte = str_Cantidad_solo(num_parte)
                    ElseIf str_temporal_parte = "-" Or str_temporal_parte.Trim.Length = 0 Then
                        str_temporal_parte = str_temporal_parte & str_Cantidad_solo(num_parte)
                    Else
                        str_temporal_parte = str_temporal_parte & "," & str_Cantidad_solo(num_parte)
                    End If
                Next
            Else
                str_temporal_parte = str_Cantidad
            End If

            ' quito las comas del principio si hubiera
            str_temporal_parte = str_temporal_parte.TrimStart(",")

            ' returna la cantidad que hay que meter en la pantalla
            FormatoCantidad = str_temporal_parte

        Catch exc As Exception
            FormatoCantidad = "Dato Invalido"
        End Try
    End Function
    Public Function Cadena_to_Deletreo(ByVal str_Cadena As String) As String
        ' Runs before the Try, so Nothing raises to the caller instead of returning a message.
        str_Cadena = str_Cadena.ToUpper
        Dim str_Letra As String
        Dim str_Salida As String = ""
        Dim f As Double
        Dim str_DeletreoNumeros As String
        Try
            ' Output pieces are joined by "-": "AB12" gives "A-B-UNO-DOS". Hyphens in the input
            ' are dropped, so "-A1" gives "A-UNO".
            For f = 1 To str_Cadena.Length
                str_Letra = Mid(str_Cadena, f, 1)
                If str_Letra = "-" Then
                    Continue For
                End If
                If str_Salida <> "" Then
                    str_Salida = str_Salida & "-"
                End If
                If IsNumeric(str_Letra) = True Then
                    Select Case Val(str_Letra)
                        Case 0
                            str_DeletreoNumeros = "CERO"
                        Case 1
                            str_DeletreoNumeros = "UNO"
                        Case 2
                            str_DeletreoNumeros = "DOS"
                        Case 3
                            str_DeletreoNumeros = "TRES"
                        Case 4
                            str_DeletreoNumeros = "CUATRO"
                        Case 5
                            str_DeletreoNumeros = "CINCO"
                        Case 6
                            str_DeletreoNumeros = "SEIS"
                        Case 7
                            str_DeletreoNumeros = "SIETE"
                        Case 8
                            str_DeletreoNumeros = "OCHO"
                        Case 9
                            str_DeletreoNumeros = "NUEVE"
                    End Select
                    str_Salida = str_Salida & str_DeletreoNumeros
                Else
                    str_Salida = str_Salida & str_Letra
                End If
            Next
            Cadena_to_Deletreo = str_Salida
        Catch exc As Exception
            Cadena_to_Deletreo = exc.Message
        End Try

    End Function
    Public Function Formato_Fecha_BaseDatos(ByVal str_Fecha As String) As String
        'Cadena con fecha que llega a la funcion
        Dim num_Longitud As Integer
        Dim str_Dia As String
        Dim str_Mes As String
        Dim num_PosicionBarra1 As Integer
        Dim num_PosicionBarra2 As Integer
        Dim str_AnoTemporal As String
        Try
            num_Longitud = str_Fecha.Length
            ' Exactly 10 characters are read by position as day, month and year, whatever the
            ' separators: "20/12/2006" gives "20061220". Numeric months are accepted only at this
            ' length.
            If num_Longitud = 10 Then
                'Eligo el dia
                str_Dia = Mid(str_Fecha, 1, 2)
                'Eliminar mes, si está en formato de letras
                str_Mes = Mid(str_Fecha, 4, 2)
                'Eligo el año
                str_AnoTemporal = Mid(str_Fecha, 7, 4)
                'Construyo la cadena en formato aaaamesdia y la llevo a la tabla
                Formato_Fecha_BaseDatos = str_AnoTemporal & str_Mes & str_Dia
            ElseIf num_Longitud > 10 Then 'El mes es letras, compruebo la longitud de la cadena para hacerle compatible en ambos casos
                ' Encontrarla primera / empezando a buscar desde la primera posicion
                num_PosicionBarra1 = InStr(1, str_Fecha, "/")
                ' Each of the two separators may be "/" or "-", looked up one after the other. The
                ' day is always the first two characters and the year the four after the second
                ' separator: "20/Diciembre/2006" gives "20061220".
                If (num_PosicionBarra1 <= 0) Then
                    num_PosicionBarra1 = InStr(1, str_Fecha, "-")
                End If
                If (num_PosicionBarra1 <= 0) Then
                    Formato_Fecha_BaseDatos = "Fecha Incorrecta"
                    Exit Function
                End If
                ' Econtrar la 2da barra, comenzando a buscar despues de la primera posicion
                num_PosicionBarra2 = num_PosicionBarra1 + 1
                num_PosicionBarra2 = InStr(num_PosicionBarra1 + 1, str_Fecha, "/")
                If (num_PosicionBarra2 <= 0) Then
                    num_PosicionBarra2 = InStr(num_PosicionBarra1 + 1, str_Fecha, "-")
                End If
                If (num_PosicionBarra2 <= 0) Then
                    Formato_Fecha_BaseDatos = "Fecha Incorrecta"
                    Exit Function
                End If
                'Eligo el dia
                str_Dia = Mid(str_Fecha, 1, 2)
                'Eliminar mes, si está en formato de letras
                str_Mes = Mid(str_Fecha, num_PosicionBarra1 + 1, num_PosicionBarra2 - (num_PosicionBarra1 + 1))
                'Elijo el año
                str_AnoTemporal = Mid(str_Fecha, num_PosicionBarra2 + 1, 4)
                ' Month names match in any case, in full or as three letters; anything else,
                ' including a numeric month in a longer string, returns "Fecha Incorrecta".
                Select Case str_Mes.ToUpper
                    Case "ENERO", "ENE"
                        str_Mes = "01"
                    Case "FEBRERO", "FEB"
                        str_Mes = "02"
                    Case "MARZO", "MAR"
                        str_Mes = "03"
                    Case "ABRIL", "ABR"
                        str_Mes = "04"
                    Case "MAYO", "MAY"
                        str_Mes = "05"
                    Case "JUNIO", "JUN"
                        str_Mes = "06"
                    Case "JULIO", "JUL"
                        str_Mes = "07"
                    Case "AGOSTO", "AGO"
                        str_Mes = "08"
                    Case "SEPTIEMBRE", "SEP"
                        str_Mes = "09"
                    Case "OCTUBRE", "OCT"
                        str_Mes = "10"
                    Case "NOVIEMBRE", "NOV"
                        str_Mes = "11"
                    Case "DICIEMBRE", "DIC"
                        str_Mes = "12"
                    Case Else
                        Formato_Fecha_BaseDatos = "Fecha Incorrecta"
                        Exit Function
                End Select
                'Construyo la cadena en formato aaaamesdia y la llevo a la tabla
                Formato_Fecha_BaseDatos = str_AnoTemporal & str_Mes & str_Dia
            Else
                ' Strings under 10 characters, such as "1/12/2006", are rejected.
                If str_Fecha = "" Then
                    Formato_Fecha_BaseDatos = "Fecha Incorrecta"
                    Exit Function
                Else
                    Formato_Fecha_BaseDatos = "Fecha Incorrecta"
                    Exit Function
                End If
            End If
        Catch exc As Exception
            Formato_Fecha_BaseDatos = "Fecha Incorrecta"
        End Try
    End Function
    Public Function Cadena_a_FormatoTitulo(ByVal str_Cadena As String) As String
        Try
            Dim str_UnaLetra As String
            Dim num_posicion As Integer
            Dim str_cadena_uno As String

            ' The text is lowercased before capitalizing, so "JUAN de LA cruz" gives "Juan De La
            ' Cruz".
            str_cadena_uno = str_Cadena.ToUpper
            str_cadena_uno = str_cadena_uno.ToLower

            str_UnaLetra = Mid(str_cadena_uno, 1, 1)
            ' Nothing raises at the ToUpper above and the exception message is returned.
            If str_Cadena.Length = 0 Then
                Return str_Cadena
            End If
            str_cadena_uno = str_UnaLetra.ToUpper + Mid(str_cadena_uno, 2, Len(str_cadena_uno) - 1)
            num_posicion = 1
            Do
                ' Only the space character starts a new word; tabs and line breaks do not. Mid
                ' past the end returns empty text, so a trailing space needs no extra check.
                num_posicion = InStr(num_posicion, str_cadena_uno, " ")
                If num_posicion > 0 Then
                    str_UnaLetra = Mid(str_cadena_uno, num_posicion + 1, 1)
                    str_cadena_uno = Mid(str_cadena_uno, 1, num_posicion) + _
                    str_UnaLetra.ToUpper + Mid(str_cadena_uno, num_posicion + 2, Len(str_cadena_uno) - num_posicion + 2)
                Else
                    Return str_cadena_uno
                End If
                num_posicion = num_posicion + 1
            Loop While num_posicion > 0
            Return str_cadena_uno
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function
    ''' <summary>
    ''' Pads on the right.
    ''' </summary>
    Public Function Rellena_Cadena(ByVal str_Cadena As String, ByVal int_Longitud_Requerida As Integer, ByVal bl_IsHTML As Boolean, ByVal str_Caracter As String) As String
        Return Rellenado_de_Cadena(str_Cadena, int_Longitud_Requerida, bl_IsHTML, str_Caracter, False)
    End Function
    Public Function Rellena_Cadena(ByVal str_Cadena As String, ByVal int_Longitud_Requerida As Integer, ByVal bl_IsHTML As Boolean, ByVal str_Caracter As String, ByVal RellenadoIzq As Boolean) As String
        Return Rellenado_de_Cadena(str_Cadena, int_Longitud_Requerida, bl_IsHTML, str_Caracter, RellenadoIzq)
    End Function
    Private Function Rellenado_de_Cadena(ByVal str_Cadena As String, ByVal int_Longitud_Requerida As Integer, ByVal bl_IsHTML As Boolean, ByVal str_Caracter As String, ByVal RellenadoIzq As Boolean)
        Dim str_Espacios As String
        Dim i As Integer
        Try
            ' Text already at or over the required length is returned unchanged, never cut.
            If str_Cadena.Length < int_Longitud_Requerida Then
                str_Espacios = ""
                For i = 1 To int_Longitud_Requerida - str_Cadena.Length
                    ' With a space as fill and bl_IsHTML set, each pad is "&nbsp;", so the result
                    ' has more characters than the length requested.
                    If str_Caracter = " " Then
                        If bl_IsHTML = True Then
                            str_Espacios = str_Espacios & "&nbsp;"
                        Else
                            str_Espacios = str_Espacios & " "
                        End If
                    Else
                        ' A fill string of several characters is repeated whole each time.
                        str_Espacios = str_Espacios & str_Caracter
                    End If
                Next
                If RellenadoIzq = False Then
                    Return str_Cadena & str_Espacios
                Else
                    Return str_Espacios & str_Cadena
                End If
            Else
                Return str_Cadena
            End If
        Catch exc As Exception
            Return exc.Message
        End Try
    End Function
    ''' <summary>
    ''' Reads the text through a three-character window. "@@|" gives "@ " and consumes all three;
    ''' "@@" followed by anything else gives three spaces; a single "@" gives one space.
    ''' </summary>
    Public Function Formatea_FichaHistorica(ByVal str_Cadena As String, ByVal bl_IsHTML As Boolean) As String
        Dim str_Letra1 As Char
        Dim str_Letra2 As Char
        Dim str_Letra3 As Char
        Dim str_Salida As String = ""
        Dim str_Posicion As Integer
        Dim I As Char
        Try
            str_Posicion = 0
            For Each I In str_Cadena
                Try
                    ' The loop ends when the window runs past the end, which leaves the last one or
                    ' two characters to the loop after this one.
                    str_Letra1 = str_Cadena.Substring(str_Posicion, 1)
                    str_Letra2 = str_Cadena.Substring(str_Posicion + 1, 1)
                    str_Letra3 = str_Cadena.Substring(str_Posicion + 2, 1)
                Catch exc As System.ArgumentOutOfRangeException
                    Exit For
                End Try
                If str_Letra1 = "@" Then
                    If str_Letra2 = "@" Then
                        If str_Letra3 = "|" Then
                            str_Salida = str_Salida + "@"
                            str_Posicion = str_Posicion + 2
                        Else
                            str_Salida = str_Salida + " "
                        End If
                        str_Salida = str_Salida + " "
                    Else
                        str_Salida = str_Salida + " "
                    End If
                ElseIf (Asc(str_Letra1) = 10) Or (Asc(str_Letra1) = 13) Then
                    If bl_IsHTML = True Then
                        str_Salida = str_Salida & "<br>"
                    End If
                Else
                    str_Salida = str_Salida & str_Letra1
                End If
                str_Posicion = str_Posicion + 1
            Next
            ' Appends the characters the window did not reach (none, one or two) with "@" turned
            ' into a space and no line-break handling.
            For Each I In str_Cadena.Substring(str_Posicion)
                If I = "@" Then
                    str_Salida = str_Salida & " "
                Else
                    str_Salida = str_Salida & I
                End If
            Next
            Return str_Salida
        Catch exc As System.Exception
            Return exc.Message
        End Try
    End Function
    Public Function Quita_Acentos(Texto As String) As String
        Try
            Dim letras1 As String
            Dim letras2 As String
            Dim i As Integer
            Dim aux As String
            Dim aux2 As String

            ' Chr reads these codes through the system's ANSI code page.
            letras1 = Chr(224) & Chr(225) & Chr(226) & Chr(228) & Chr(192) & Chr(193) & Chr(194) & Chr(196)
            letras1 = letras1 & Chr(232) & Chr(233) & Chr(234) & Chr(235) & Chr(200) & Chr(201) & Chr(202) & Chr(203)
            letras1 = letras1 & Chr(236) & Chr(237) & Chr(238) & Chr(239) & Chr(204) & Chr(205) & Chr(206) & Chr(207)
            letras1 = letras1 & Chr(242) & Chr(243) & Chr(244) & Chr(246) & Chr(210) & Chr(211) & Chr(212) & Chr(214)
            letras1 = letras1 & Chr(249) & Chr(250) & Chr(251) & Chr(252) & Chr(217) & Chr(218) & Chr(219) & Chr(220)
            letras2 = "aaaaAAAA"
            letras2 = letras2 & "eeeeEEEE"
            letras2 = letras2 & "iiiiIIII"
            letras2 = letras2 & "ooooOOOO"
            letras2 = letras2 & "uuuuUUUU"

            ' Each character of letras1 is replaced by the one at the same position in letras2, so
            ' both must keep the same length and order: five groups of four lowercase then four
            ' uppercase, 40 in all.
            For i = 0 To letras2.Length - 1
                aux = letras1.Substring(i, 1)
                aux2 = letras2.Substring(i, 1)
                Texto = Texto.Replace(aux, aux2)
            Next

            Quita_Acentos = Texto

        Catch exc As Exception
            Quita_Acentos = exc.Message
            Exit Function
        End Try
    End Function
    Public Function Redondea_Cantidad(ByVal str_Numero As String, ByVal int_Decimales As Integer) As String
        Dim i As Integer
        Dim num_longitud As Integer
        Dim str_Decimales As String
        ' Declared outside the Try, so text that Fix cannot convert raises to the caller instead
        ' of returning a message. Fix keeps the whole part and its sign: "12.345" gives "12" and
        ' "-12.3" gives "-12"; "-0.35" keeps its sign as "-0".
        Dim str_enteros As String = Fix(str_Numero)
        If Left(str_Numero, 1) = "-" And Left(str_enteros, 1) <> "-" Then str_enteros = "-" & str_enteros
        Try
            ' The decimals are whatever follows the integer digits and one separator character:
            ' "12.345" gives "345". Without a separator, int_Decimales zeros are used.
            If Len(str_Numero) - Len(str_enteros) <> 0 Then
                str_Decimales = Right(str_Numero, Len(str_Numero) - Len(str_enteros) - 1)
            Else
                str_Decimales = ""
                For i = 1 To int_Decimales
                    str_Decimales = str_Decimales & "0"
                Next i
            End If

            ' Rounding looks only at the one digit past the requested precision; the rest is
            ' dropped, so "12.3449" with 2 keeps "344" and returns "12.34".
            If Len(str_Decimales) >= int_Decimales + 1 Then
                str_Decimales = Left(str_Decimales, int_Decimales + 1)
                ' Single-digit text comparison; "5" through "9" round up.
                If Mid(str_Decimales, int_Decimales + 1, 1) >= "5" Then
                    str_Decimales = Left(str_Decimales, int_Decimales)
                    num_longitud = str_Decimales.Length
                    ' With int_Decimales 0 no digit is kept, and Val reads the empty text as 0.
                    Dim dbl_NumeroTemp As Double = Val(str_Decimales)
                    dbl_NumeroTemp = dbl_NumeroTemp + 1
                    ' A carry shows as the incremented value being one digit longer than
                    ' int_Decimales: "12.995" with 2 gives 99 + 1 = 100, three digits, so the
                    ' integer part becomes 13, the decimals "00", and the result "13.00". A
                    ' negative number carries away from zero: "-12.995" gives "-13.00".
                    If Len(CStr(dbl_NumeroTemp)) = int_Decimales + 1 Then
                        str_enteros = CDbl(str_enteros) + IIf(Left(str_Numero, 1) = "-", -1, 1)
                    End If
                    str_Decimales = Right(dbl_NumeroTemp, int_Decimales)
                    ' Restores leading zeros lost in the Double conversion: "1.045" with 2 gives
                    ' "04", 4 + 1 = 5, padded back to "05", returning "1.05".
                    For i = str_Decimales.Length To num_longitud - 1
                        str_Decimales = "0" + str_Decimales
                    Next i
                Else
                    str_Decimales = Left(str_Decimales, int_Decimales)
                End If
            Else
                str_Decimales = Left(str_Decimales, int_Decimales)
            End If

            ' Pads short decimals on the right: "1.5" with 2 returns "1.50" and "7" with 2 returns
            ' "7.00".
            For i = str_Decimales.Length To int_Decimales - 1
                str_Decimales = str_Decimales + "0"
            Next i

            ' The result always uses "." before the decimals.
            Redondea_Cantidad = str_enteros + "." + str_Decimales

        Catch exc As Exception
            Redondea_Cantidad = exc.Message
            Exit Function
        End Try
    End Function
    Public Function EliminaSimbolosSQL(ByVal Texto As String, ByVal Correo As Boolean) As String
        ' Any runtime error in this function is skipped and execution continues with the next
        ' statement.
        On Error Resume Next

        ' Empty or blank text is returned as given, without lowercasing.
        If (Texto.Trim.Length = 0) Then
            Return Texto
        End If

        Dim Devolver As String
        ' Everything is lowercased first, so the result is always lowercase.
        Devolver = LCase(Texto)

        ' "[" becomes "[[" plus a Chr(0) marker so that the "[" characters added by the "]"
        ' replacement next are not escaped a second time. The marker is turned into "[[]" further
        ' down.
        Devolver = Replace(Devolver, "[", "[[" & Chr(0)) 'Corchetes
        Devolver = Replace(Devolver, "]", "[]]") 'Corchetes

        Devolver = Replace(Devolver, "<", "") 'Menor que
        Devolver = Replace(Devolver, ">", "") 'Mayor que
        ' Keywords are removed as plain substrings, also inside ordinary words: "selection"
        ' becomes "ion" and "nullify" becomes "ify". The removal is repeated until nothing
        ' changes, so a keyword split by another one, as in "seldroplect", is removed too.
        Dim Anterior As String
        Do
            Anterior = Devolver
            Devolver = Replace(Devolver, "script", "") 'Script
            Devolver = Replace(Devolver, "select", "") 'SELECT
            Devolver = Replace(Devolver, "table", "") 'table
            Devolver = Replace(Devolver, "create", "") 'Create
            Devolver = Replace(Devolver, "insert", "") 'Insert
            Devolver = Replace(Devolver, "update", "") 'UPDATE
            Devolver = Replace(Devolver, "delete", "") 'DELETE
            Devolver = Replace(Devolver, "drop", "") 'DROP
            Devolver = Replace(Devolver, "exec", "") 'Exec
            Devolver = Replace(Devolver, "declare", "") 'DECLARE
            Devolver = Replace(Devolver, "alter", "") 'ALTER
            Devolver = Replace(Devolver, "union", "") 'UNION al inyectar codigo
            Devolver = Replace(Devolver, "null", "")  'NULL al inyectar codigo
            Devolver = Replace(Devolver, "schema", "")  'esquema de las tablas
            Devolver = Replace(Devolver, "execute", "")  'ejecutar
            Devolver = Replace(Devolver, "SCRIPT", "") 'Script
            Devolver = Replace(Devolver, "SELECT", "") 'SELECT
            Devolver = Replace(Devolver, "TABLE", "") 'table
            Devolver = Replace(Devolver, "CREATE", "") 'Create
            Devolver = Replace(Devolver, "INSERT", "") 'Insert
            Devolver = Replace(Devolver, "UPDATE", "") 'UPDATE
            Devolver = Replace(Devolver, "DELETE", "") 'DELETE
            Devolver = Replace(Devolver, "DROP", "") 'DROP
            Devolver = Replace(Devolver, "EXEC", "") 'Exec
            Devolver = Replace(Devolver, "DECLARE", "") 'DECLARE
            Devolver = Replace(Devolver, "ALTER", "") 'ALTER
            Devolver = Replace(Devolver, "UNION", "") 'UNION al inyectar codigo
            Devolver = Replace(Devolver, "NULL", "")  'NULL al inyectar codigo
            Devolver = Replace(Devolver, "SCHEMA", "")  'esquema de las tablas
            Devolver = Replace(Devolver, "EXECUTE", "")  'ejecutar
        Loop While Devolver <> Anterior
        Devolver = Replace(Devolver, ";", "")    'Punto y Coma
        Devolver = Replace(Devolver, Chr(34), "") 'Comillas Dobles
        ' This must run before vbNullChar is removed below; otherwise the Chr(0) marker would
        ' vanish and every "[" would end up as "[[". Net result: "[" gives "[[]" and "]" gives
        ' "[]]".
        Devolver = Replace(Devolver, "[[" & Chr(0), "[[]")
        Devolver = Replace(Devolver, "'", "") 'Apostrofe
        Devolver = Replace(Devolver, "%", "") 'Signo porcentaje

        Devolver = Replace(Devolver, vbCr, "") 'Retorno de carro
        Devolver = Replace(Devolver, vbLf, "") 'Nueva línea
        Devolver = Replace(Devolver, vbNullChar, "") 'Caracter Null

        Devolver = Replace(Devolver, "=", "") 'Igual
        Devolver = Replace(Devolver, "&", "") 'Ampersand
        Devolver = Replace(Devolver, "$", "") 'Dolar
        Devolver = Replace(Devolver, "(", "") 'Apertura paréntesis
        Devolver = Replace(Devolver, ")", "") 'Cierre paréntesis
        Devolver = Replace(Devolver, "\", "") 'Barra invertida
        Devolver = Replace(Devolver, ",", "") 'Coma
        Devolver = Replace(Devolver, "+", "") 'Mas
        ' With Correo True the "@" and "-" of an e-mail address are kept; "." is never removed.
        If Correo = False Then
            Devolver = Replace(Devolver, "@", "")
            Devolver = Replace(Devolver, "-", "") 'Guion
        End If
        'ATENCIÓN: Puede que determinado texto que deseemos insertar en la base de datos no admita alguno de estos caracteres, dado que
        'EliminaSimbolosSQL(Texto) va a devolver de todas formas la cadena filtrada, lo aconsejable sería que se controlara por programación la
        'longitud del campo, de forma que nos ahorremos situaciones de un texto advertido cómo posible ataque cuando en realidad no lo es, por
        'ejemplo: "En <BR> comienza la noticia es <BR>Bueno..." en donde valdría mas con probar con otra etiqueta. con excepción la etiqueta CR
        'por lo demas debe tratarse como si fuera un virus.
        Return Devolver
    End Function

End Class
