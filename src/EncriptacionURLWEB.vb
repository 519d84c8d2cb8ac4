Imports Microsoft.VisualBasic

''' <summary>
''' Variant of the numeric scheme for query strings. The coded result is always characters, and
''' eight characters that have meaning in a URL are replaced by letter tokens, which decoding
''' replaces again before reversing the arithmetic.
''' </summary>
Public Class EncriptacionURLWEB
#Region "Encriptar De Manera Media"
    ''' <summary>
    ''' Action 1 codes the text with a random seed and any other action decodes it; empty input
    ''' returns an empty string either way.
    ''' </summary>
    Public Function EncriptarURL(ByVal txt_Informacion As String, ByVal int_Accion As Integer) As String
        ' int_Accion - 1- Sera Encriptar
        ' int_Accion - 2- DesEncripa
        Dim aleatorio As Integer

        If (txt_Informacion.Length = 0) Then
            Return ""
        End If

        If int_Accion = 1 Then
            'Rutina para Encriptar
            aleatorio = CType(NumeroAleatorio(), Integer)
            ' This differs from Encripta_Medio with ResultadoNumerico False only by the token
            ' substitution applied at the end of Encripta.
            Return Encripta(ArmaCadenaParaEncriptado(txt_Informacion), aleatorio)
        Else
            'Rutina para DesEncriptar
            Return ArmaCadenaParaDesEncriptado(DesEncripta(txt_Informacion))
        End If
    End Function

    ''' <summary>
    ''' Turns text into three-digit codes, so "AB" becomes "065066".
    ''' </summary>
    Private Function ArmaCadenaParaEncriptado(ByVal txt_Informacion As String) As String
        Dim ResultadoCadena As String
        Dim X As Integer
        ResultadoCadena = ""
        For X = 1 To Len(txt_Informacion)
            ResultadoCadena &= Format(Asc(Mid(txt_Informacion, X, 1)), "000")
        Next
        Return ResultadoCadena

    End Function

    ''' <summary>
    ''' Turns three-digit codes back into text, one character per triplet.
    ''' </summary>
    Private Function ArmaCadenaParaDesEncriptado(ByVal txt_Informacion As String) As String
        Dim ResultadoCadena As String
        Dim X As Integer
        ResultadoCadena = ""
        For X = 1 To Len(txt_Informacion) Step 3
            ResultadoCadena &= Chr(Val(Mid(txt_Informacion, X, 3)))
        Next
        Return ResultadoCadena

    End Function

    Private Function NumeroAleatorio() As Long
        'Funcion Encargada de Generar un numero aleatorio

        Randomize()
        Dim numero_aleatorio As Object
        numero_aleatorio = Int((99 * Rnd()) + 1)
        ' The seed runs from 101 to 199, so Format with "000" gives exactly three digits, and
        ' those become one trailing character.
        Return numero_aleatorio + 100

    End Function

    Private Function ExtraeValoresSerie(ByVal NumeroSerie As String) As String
        Dim Lenserie As Integer
        Dim I As Integer
        Dim ValorSerie As String
        Dim Reduce As Long

        ' ONDULADA al digito especial y Tambien a la progresion de los digitos

        Lenserie = Len(NumeroSerie)
        ValorSerie = NumeroSerie
        ExtraeValoresSerie = ""

        ' Keeps every second character, counting back from the last, as a single digit, so "12345"
        ' gives "135".
        For I = Len(ValorSerie) To 1 Step -2
            Reduce = ExtraeDigito(Val(Mid(ValorSerie, I, 1)))
            ExtraeValoresSerie = Trim(Str(Reduce)) & ExtraeValoresSerie
        Next I

    End Function


    ''' <summary>
    ''' Worked example: a single space (code 32) with seed 123 (offset 6) gives 38, so "038123"
    ''' becomes the characters with codes 38 and 123. Code 38 is "&amp;", which the substitutions
    ''' below then write as "S10S".
    ''' </summary>
    Private Function Encripta(ByVal Informacion As String, ByVal Aleatorio As Long) As String
        Dim longitud As Integer
        Dim ValorInicial As String
        Dim Serie As Integer
        Dim Aux As Long
        Dim Respuesta As String

        Dim I As Integer

        longitud = Len(Informacion)
        If (longitud Mod 2) <> 0 Then
            longitud = longitud + 1
        End If

        ValorInicial = Informacion

        Serie = ExtraeDigito(Aleatorio)
        Aux = Serie
        Respuesta = ""

        For I = Len(ValorInicial) To 1 Step -3
            Aux = Val(Mid(ValorInicial, I - 2, 3)) + Aux
            Respuesta = Format(Aux, "000") & Respuesta
            Aux = ExtraeDigito(Aux)
        Next I

        Respuesta = Respuesta & Format(Aleatorio, "000")
        Respuesta = ArmaCadenaParaDesEncriptado(Respuesta)

        ' DesEncripta must undo this same list of substitutions; adding a character here without
        ' its reverse there breaks decoding.
        Respuesta = Respuesta.Replace("&", "S10S")
        Respuesta = Respuesta.Replace("#", "S11S")
        Respuesta = Respuesta.Replace("<", "S12S")
        Respuesta = Respuesta.Replace(">", "S13S")
        Respuesta = Respuesta.Replace("/", "S14S")
        Respuesta = Respuesta.Replace("+", "S15S")
        Respuesta = Respuesta.Replace("%", "S16S")
        Respuesta = Respuesta.Replace("""", "S17S")

        Return Respuesta

    End Function

    ''' <summary>
    ''' Replaces the tokens first, then maps the characters to codes, reads the seed and subtracts
    ''' the chained offsets.
    ''' </summary>
    Private Function DesEncripta(ByVal Informacion As String) As String
        Dim Puntero As Long
        Dim longitud As Integer

        Dim ValorInicial As String
        Dim ValorFinal As String

        Dim I As Integer
        Dim Serie As Long
        Dim Aux As Long

        Dim Almacena As Long


        longitud = Len(Informacion)
        If longitud < 1 Then
            Return "123"
        End If

        ' Tokens must become characters again before ArmaCadenaParaEncriptado runs; otherwise
        ' "S10S" would turn into four triplets instead of the single code 038.
        Informacion = Informacion.Replace("S10S", "&")
        Informacion = Informacion.Replace("S11S", "#")
        Informacion = Informacion.Replace("S12S", "<")
        Informacion = Informacion.Replace("S13S", ">")
        Informacion = Informacion.Replace("S14S", "/")
        Informacion = Informacion.Replace("S15S", "+")
        Informacion = Informacion.Replace("S16S", "%")
        Informacion = Informacion.Replace("S17S", """")

        Informacion = ArmaCadenaParaEncriptado(Informacion)

        longitud = Len(Informacion)
        ' The last three digits are the seed that Encripta appended.
        Puntero = Val(Mid(Informacion, longitud - 2, 3))

        ValorInicial = Informacion

        Serie = ExtraeDigito(Puntero)
        Aux = Serie

        ValorFinal = ""

        For I = Len(ValorInicial) - 3 To 1 Step -3
            If I < 3 Then

                DesEncripta = "123"
                Exit For
            End If

            Almacena = Val(Mid(ValorInicial, I - 2, 3)) - Aux

            ValorFinal = Format(Almacena, "000") & ValorFinal

            ' The next offset comes from the coded triplet, matching the way Encripta chains its
            ' offsets.
            Aux = ExtraeDigito(Val(Mid(ValorInicial, I - 2, 3)))
        Next I

        Return ValorFinal

    End Function

    ''' <summary>
    ''' Digit root: sums the digits until one digit is left, e.g. 74 gives 11 and then 2.
    ''' </summary>
    Private Function ExtraeDigito(ByVal Cantidad As Long) As Integer
        Dim Cadena As String
        Dim Serie As Long

        Dim I As Integer

        Cadena = Trim(Str(Cantidad))

        Do While True
            Serie = 0
            For I = 1 To Len(Cadena)
                Serie = Serie + Val(Mid(Cadena, I, 1))
            Next
            Cadena = Trim(Str(Serie))
            If Len(Cadena) = 1 Then
                Return Serie
            End If
        Loop

    End Function


#End Region

    ''' <summary>
    ''' Returns the line that follows the "[ENCRIPTAR]" header in a fixed INI file, or whichever
    ''' message ExtraerInformacionConfigINI gives instead.
    ''' </summary>
    Private Function VerificarKey() As String
        Dim Llave As String
        Llave = ExtraerInformacionConfigINI("C:\Inetpub\wwwroot\Encriptar.ini", "[ENCRIPTAR]")
        Return Llave
    End Function
    ''' <summary>
    ''' Reads the file line by line until a line equals Parametro exactly and returns the line after
    ''' it. A matching header on the last line returns Nothing.
    ''' </summary>
    Private Function ExtraerInformacionConfigINI(ByVal PathFile As String, ByVal Parametro As String) As String
        Dim ArchivoConfiguracion As System.IO.StreamReader
        Dim Linea As String

        If System.IO.File.Exists(PathFile) = False Then
            ' A missing file gives a message string rather than an error, so the result has the
            ' same type as a real key.
            Return "Archivo Llave No Encontrado"
        End If

        ArchivoConfiguracion = New System.IO.StreamReader(PathFile)

        Linea = ArchivoConfiguracion.ReadLine()
        Do Until Linea Is Nothing
            If Linea = Parametro Then
                Linea = ArchivoConfiguracion.ReadLine()
                ExtraerInformacionConfigINI = Linea
                ArchivoConfiguracion.Close()
                Return ExtraerInformacionConfigINI
            Else
                Linea = ArchivoConfiguracion.ReadLine()
            End If
        Loop
        ArchivoConfiguracion.Close()
        ' Reaching the end of the file without finding the header returns an empty string.
        Return ""

    End Function


End Class
