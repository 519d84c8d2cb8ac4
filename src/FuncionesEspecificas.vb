''' <summary>
''' Spells a whole number from zero up in lower-case Spanish words. It splits off millions, then
''' thousands, then hundreds, recursing on each quotient and on the remainder, and joins the pieces
''' with spaces. Apocope shortens a final "uno" wherever that number stands before "mil" or
''' "millones".
''' </summary>
Public Class FuncionesEspecificas
    ''' <summary>
    ''' Writes a whole number in Spanish words, in lower case: 20 gives "veinte", 115 "ciento
    ''' quince", 2006 "dos mil seis" and 1000000 "un millón".
    ''' </summary>
    Public Function ConvierteNumeroASTexto(ByVal lng_Numero As Long) As String
        ' Each number from 0 to 29 has a word of its own, so these never need a "y" join.
        Dim str_Unidades() As String = {"cero", "uno", "dos", "tres", "cuatro", "cinco", "seis", "siete", "ocho", "nueve", _
            "diez", "once", "doce", "trece", "catorce", "quince", "dieciséis", "diecisiete", "dieciocho", "diecinueve", _
            "veinte", "veintiuno", "veintidós", "veintitrés", "veinticuatro", "veinticinco", "veintiséis", "veintisiete", "veintiocho", "veintinueve"}
        ' Indexed by the tens digit; slots 0 to 2 stay empty because numbers under 30 never reach
        ' this array.
        Dim str_Decenas() As String = {"", "", "", "treinta", "cuarenta", "cincuenta", "sesenta", "setenta", "ochenta", "noventa"}
        ' Indexed by the hundreds digit; "ciento" is the form used before a remainder, since
        ' exactly 100 is caught earlier as "cien".
        Dim str_Centenas() As String = {"", "ciento", "doscientos", "trescientos", "cuatrocientos", "quinientos", "seiscientos", "setecientos", "ochocientos", "novecientos"}
        Dim str_Texto As String
        Dim lng_Resto As Long

        Select Case lng_Numero
            Case Is < 30
                Return str_Unidades(lng_Numero)
            Case Is < 100
                ' For 45: 45 \ 10 = 4 gives "cuarenta", and the remainder 5 adds " y cinco".
                str_Texto = str_Decenas(lng_Numero \ 10)
                lng_Resto = lng_Numero Mod 10
                If lng_Resto > 0 Then
                    str_Texto = str_Texto & " y " & str_Unidades(lng_Resto)
                End If
                Return str_Texto
            Case 100
                Return "cien"
            Case Is < 1000
                ' The remainder is handled by the shared tail below: 115 gives "ciento", then
                ' remainder 15 adds "quince".
                str_Texto = str_Centenas(lng_Numero \ 100)
                lng_Resto = lng_Numero Mod 100
            Case Is < 1000000
                ' "uno" is shortened before "mil": 21000 gives "veintiún mil", 1000 only "mil".
                If lng_Numero \ 1000 = 1 Then
                    str_Texto = "mil"
                Else
                    ' For 101000: 101 spells "ciento uno", apocope gives "ciento un", then " mil".
                    str_Texto = Apocope(ConvierteNumeroASTexto(lng_Numero \ 1000)) & " mil"
                End If
                lng_Resto = lng_Numero Mod 1000
            Case Else
                If lng_Numero \ 1000000 = 1 Then
                    str_Texto = "un millón"
                Else
                    ' For 2500000: "dos millones", then the remainder 500000 adds "quinientos
                    ' mil".
                    str_Texto = Apocope(ConvierteNumeroASTexto(lng_Numero \ 1000000)) & " millones"
                End If
                lng_Resto = lng_Numero Mod 1000000
        End Select

        ' A zero remainder adds nothing, so 500 stays "quinientos" and gains no "cero".
        If lng_Resto > 0 Then
            str_Texto = str_Texto & " " & ConvierteNumeroASTexto(lng_Resto)
        End If
        Return str_Texto
    End Function

    Private Function Apocope(ByVal str_Texto As String) As String
        ' Drops the last three letters "uno" and appends an accented "ún", giving "veintiún".
        If str_Texto.EndsWith("veintiuno") Then
            Return str_Texto.Substring(0, str_Texto.Length - 3) & "ún"
        ElseIf str_Texto.EndsWith("uno") Then
            Return str_Texto.Substring(0, str_Texto.Length - 1)
        End If
        Return str_Texto
    End Function
End Class
