Imports System.Web.UI.WebControls
Imports FuncionesGenerales

' A few of the library's jobs, as a page would call them, with what they return.
Module Ejemplo
    Sub Main()
        ' UTF-8 with no byte-order mark, so the accented month names and other non-ASCII text
        ' print as written and no BOM bytes start the output.
        Console.OutputEncoding = New Text.UTF8Encoding(False)

        Dim ddl_Mes As New DropDownList
        Dim objCargar As New CargarDDL
        ' Format 4 gives full month names ("Enero"), as the month tests show; True appends the
        ' prompt text as a last item after the twelve months.
        objCargar.LlenarDDL_Mes(ddl_Mes, 4, True, "--Seleccione--")
        Console.WriteLine("Meses: " & String.Join(", ", ddl_Mes.Items.Cast(Of ListItem).Select(Function(i) i.Value & "=" & i.Text)))

        Dim objFormato As New Formateo
        ' Format 3 puts the weekday before the date, and format 5 spells out the day and the year
        ' in Spanish words.
        Console.WriteLine("Fecha: " & objFormato.FormatoFecha("20061220", 3))
        Console.WriteLine("En palabras: " & objFormato.FormatoFecha("20061220", 5))
        Console.WriteLine("Precio: " & objFormato.FormatoPrecio("1234567.5", True, 2))

        Dim objValida As New Validaciones
        Console.WriteLine("¿Correo válido 'ana.lopez@correo.com.mx'? " & objValida.Valida_Email("ana.lopez@correo.com.mx"))
        Console.WriteLine("¿Correo válido 'ana.lopez@correo'? " & objValida.Valida_Email("ana.lopez@correo"))

        Dim objURL As New EncriptacionURLWEB
        ' Mode 1 encrypts and mode 2, used below, decrypts. The key is random, so the encrypted
        ' text changes from run to run, but decrypting still returns the input.
        Dim sCifrado As String = objURL.EncriptarURL("IdCliente=15&Nombre=José", 1)
        Console.WriteLine("Parámetro cifrado: " & sCifrado)
        Console.WriteLine("Parámetro descifrado: " & objURL.EncriptarURL(sCifrado, 2))
    End Sub
End Module
