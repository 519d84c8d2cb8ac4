Imports Microsoft.VisualBasic

''' <summary>
''' Two reversible text scramblers. One shifts every character by a fixed amount. The other turns
''' text into three-digit character codes, chains a running offset through them and carries the
''' random seed at the end.
''' </summary>
Public Class Encriptacion
#Region "Encriptar de Manera Basica"
    ''' <summary>
    ''' Shifts each character code by 4: action 1 subtracts and any other action adds, so "E" (69)
    ''' becomes "A" (65) and back again.
    ''' </summary>
    Public Function Encripta_Basico(ByVal txt_Informacion As String, ByVal int_Accion As Integer) As String
        ' int_Accion ---  1 - Encripta   2 - Desencripta
        Dim x As Integer
        Dim resultado As String

        Try
            resultado = ""
            For x = 1 To Len(txt_Informacion)
                If int_Accion = 1 Then
                    resultado &= Chr(Asc(Mid(txt_Informacion, x, 1)) - 4)
                Else
                    resultado &= Chr(Asc(Mid(txt_Informacion, x, 1)) + 4)
                End If
            Next
            Encripta_Basico = resultado
        Catch ex As Exception
            ' If a conversion fails, the exception message is returned in place of the result, so
            ' the output string alone does not show whether the call worked.
            Encripta_Basico = ex.Message
        End Try

    End Function

#End Region

#Region "Encriptar De Manera Media"
    ''' <summary>
    ''' Action 1 codes the text with a fresh random seed, so the same input usually codes
    ''' differently each time; any other action reverses the coding. ResultadoNumerico must be the
    ''' same on both sides: True keeps the digit string, and False turns each triplet back into one
    ''' character.
    ''' </summary>
    Public Function Encripta_Medio( _
            ByVal txt_Informacion As String, _
            ByVal int_Accion As Integer, _
            ByVal ResultadoNumerico As Boolean) As String
        Dim aleatorio As Integer

        ' int_Accion - 1- Sera Encriptar
        ' int_Accion - 2- DesEncripa

        If (txt_Informacion.Length = 0) Then
            ' Empty input returns an empty string in both directions, before any seed is drawn.
            Return ""
        End If

        If int_Accion = 1 Then
            'Rutina para Encriptar
            aleatorio = CType(NumeroAleatorio(), Integer)
            Return Encripta(ArmaCadenaParaEncriptado(txt_Informacion), aleatorio, ResultadoNumerico)
        Else
            'Rutina para DesEncriptar
            Return ArmaCadenaParaDesEncriptado(DesEncripta(txt_Informacion, ResultadoNumerico))
        End If
    End Function

    ''' <summary>
    ''' Writes each character as its three-digit Asc code, so "AB" becomes "065066"; decoding
    ''' depends on every code fitting in three digits.
    ''' </summary>
    Private Function ArmaCadenaParaEncriptado(ByVal txt_Información As String) As String
        Dim ResultadoCadena As String
        Dim X As Integer
        ResultadoCadena = ""
        For X = 1 To Len(txt_Información)
            ResultadoCadena &= Format(Asc(Mid(txt_Información, X, 1)), "000")
        Next
        Return ResultadoCadena

    End Function

    ''' <summary>
    ''' Reads the string three digits at a time and turns each triplet back into a character, so
    ''' "065066" gives "AB".
    ''' </summary>
    Private Function ArmaCadenaParaDesEncriptado(ByVal txt_Información As String) As String
        Dim ResultadoCadena As String
        Dim X As Integer
        ResultadoCadena = ""
        For X = 1 To Len(txt_Información) Step 3
            ResultadoCadena &= Chr(Val(Mid(txt_Información, X, 3)))
        Next
        Return ResultadoCadena

    End Function

    Private Function NumeroAleatorio() As Long
        'Funcion Encargada de Generar un numero aleatorio

        Randomize()
        Dim numero_aleatorio As Object
        ' Rnd is in [0,1), so this yields 1 to 99, and the returned seed runs from 101 to 199.
        numero_aleatorio = Int((99 * Rnd()) + 1)
        Return numero_aleatorio + 100

    End Function

    Public Function ExtraeValoresSerie(ByVal NumeroSerie As String) As String
        Dim Lenserie As Integer
        Dim I As Integer
        Dim ValorSerie As String
        Dim Reduce As Long

        ' ONDULADA al digito especial y Tambien a la progresion de los digitos

        Lenserie = Len(NumeroSerie)
        ValorSerie = NumeroSerie
        ExtraeValoresSerie = ""

        ' Takes every second character, counting back from the last one, and reduces each to one
        ' digit: "12345" gives "135" and "1234" gives "24". A non-digit character counts as 0.
        For I = Len(ValorSerie) To 1 Step -2
            Reduce = ExtraeDigito(Val(Mid(ValorSerie, I, 1)))
            ExtraeValoresSerie = Trim(Str(Reduce)) & ExtraeValoresSerie
        Next I

    End Function


    Private Function Encripta(ByVal Información As String, ByVal Aleatorio As Long, ByVal ResultadoNumerico As Boolean) As String
        Dim longitud As Integer
        Dim ValorInicial As String
        Dim Serie As Integer
        Dim Aux As Long
        Dim Respuesta As String

        Dim I As Integer

        longitud = Len(Información)
        If (longitud Mod 2) <> 0 Then
            longitud = longitud + 1
        End If

        ValorInicial = Información

        Serie = ExtraeDigito(Aleatorio)
        Aux = Serie
        Respuesta = ""

        ' Works from the last triplet to the first. Each code gets the running offset added, and
        ' the next offset is the digit root of that sum. With "065066" and seed 123 (offset 6):
        ' 66+6=72, next offset 9; 65+9=74, giving "074072". For codes up to 255 a sum is at most
        ' 264, so it stays three digits.
        For I = Len(ValorInicial) To 1 Step -3
            Aux = Val(Mid(ValorInicial, I - 2, 3)) + Aux
            Respuesta = Format(Aux, "000") & Respuesta
            Aux = ExtraeDigito(Aux)
        Next I

        ' Format with "00" still writes all three digits of a seed between 101 and 199, so the
        ' seed is always the last three digits; DesEncripta reads it back from there, e.g.
        ' "074072123".
        Respuesta = Respuesta & Format(Aleatorio, "00")
        If ResultadoNumerico = False Then
            Respuesta = ArmaCadenaParaDesEncriptado(Respuesta)
        End If

        Return Respuesta

    End Function

    ''' <summary>
    ''' Reverses Encripta. It reads the seed from the last three digits, then walks backwards over
    ''' the triplets that come before it.
    ''' </summary>
    Private Function DesEncripta(ByVal Informacion As String, ByVal ResultadoNumerico As Boolean) As String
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
        If ResultadoNumerico = False Then
            Informacion = ArmaCadenaParaEncriptado(Informacion)
        Else
            'Se Realiza la Buscqueda Normal
            longitud = Len(Informacion)
        End If

        longitud = Len(Informacion)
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

            ' Subtracts the offset. The next offset is the digit root of the coded triplet, not of
            ' the decoded one, which mirrors Encripta: "074072123" has seed 123 and offset 6, so
            ' 72-6=66, then offset 9 and 74-9=65, giving "065066".
            Almacena = Val(Mid(ValorInicial, I - 2, 3)) - Aux

            ValorFinal = Format(Almacena, "000") & ValorFinal

            Aux = ExtraeDigito(Val(Mid(ValorInicial, I - 2, 3)))
        Next I

        Return ValorFinal

    End Function

    ''' <summary>
    ''' Sums the decimal digits repeatedly until one digit is left, which is the digit root: 199
    ''' gives 19, then 10, then 1, and 0 gives 0.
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

End Class
