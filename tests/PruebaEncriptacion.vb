''' <summary>
''' Checks that each cipher round-trips: text encrypted with option 1 and decrypted with option 2
''' must come back unchanged. It also checks the form of the output, such as digits only, or no
''' characters reserved in a URL.
''' </summary>
Public Class PruebaEncriptacion
    Private ReadOnly cifrado As New Encriptacion
    Private ReadOnly cifradoURL As New EncriptacionURLWEB

    <Fact>
    Public Sub Encripta_BasicoDesplazaCuatroYRegresa()
        Assert.Equal("Dkh]", cifrado.Encripta_Basico("Hola", 1))
        Assert.Equal("Hola", cifrado.Encripta_Basico("Dkh]", 2))
    End Sub

    <Fact>
    Public Sub Encripta_MedioRegresaElTextoEnSusDosFormas()
        ' True must yield digits only, False some other form, and both must decode back.
        Dim sNumerico As String = cifrado.Encripta_Medio("Pedro Pérez #15", 1, True)
        Assert.Matches("^[0-9]+$", sNumerico)
        Assert.NotEqual("Pedro Pérez #15", sNumerico)
        Assert.Equal("Pedro Pérez #15", cifrado.Encripta_Medio(sNumerico, 2, True))
        Dim sLetras As String = cifrado.Encripta_Medio("Pedro Pérez #15", 1, False)
        Assert.NotEqual("Pedro Pérez #15", sLetras)
        Assert.Equal("Pedro Pérez #15", cifrado.Encripta_Medio(sLetras, 2, False))
        ' Empty input gives empty output.
        Assert.Equal("", cifrado.Encripta_Medio("", 1, True))
    End Sub

    <Fact>
    Public Sub ExtraeValoresSerieTomaUnDigitoDeCadaDosDesdeLaDerecha()
        ' Keeps every other digit counting from the right, in the original order: 987654 keeps 8,
        ' 6, 4, and 12345 keeps 1, 3, 5.
        Assert.Equal("864", cifrado.ExtraeValoresSerie("987654"))
        Assert.Equal("135", cifrado.ExtraeValoresSerie("12345"))
    End Sub

    <Fact>
    Public Sub EncriptarURLNoDejaCaracteresReservadosYRegresa()
        ' The input holds every character that a query string treats specially, plus accented
        ' letters.
        Dim sTexto As String = "id=15&nombre=José/Ñ+100% ""a"" <b> #2"
        ' The key is random: several rounds reach several keys.
        For i As Integer = 1 To 40
            Dim sCifrado As String = cifradoURL.EncriptarURL(sTexto, 1)
            ' -1 means the output contains none of & # < > / + % or the double quote.
            Assert.Equal(-1, sCifrado.IndexOfAny("&#<>/+%""".ToCharArray()))
            Assert.Equal(sTexto, cifradoURL.EncriptarURL(sCifrado, 2))
        Next
        Assert.Equal("", cifradoURL.EncriptarURL("", 1))
    End Sub
End Class
