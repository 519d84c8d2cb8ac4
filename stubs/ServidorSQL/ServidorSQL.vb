' ServidorSQL: a small stand-in for SQL Server, for tests and tries on this machine only; it is no
' SQL Server. It listens on 127.0.0.1 and speaks the part of TDS 7.4 that System.Data.SqlClient uses:
' PRELOGIN (encryption not supported, so no TLS), LOGIN7 for any user, and SQL batches, which it runs
' on SQLite. T-SQL that SQLite does not know is answered with SQLite's error.
' Use: ServidorSQL <puerto> <archivo.db> [esquema.sql]
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports Microsoft.Data.Sqlite

Module ServidorSQL
    Private Const TAMANO_PAQUETE As Integer = 4096
    ' SQL_Latin1_General_CP1_CI_AS
    Private ReadOnly COLACION As Byte() = {&H9, &H4, &HD0, &H0, &H34}

    Sub Main(ByVal args As String())
        Dim sCadena As String = New SqliteConnectionStringBuilder With {.DataSource = args(1)}.ToString()
        If args.Length > 2 Then
            Using conexion As New SqliteConnection(sCadena), comando As New SqliteCommand(File.ReadAllText(args(2)), conexion)
                conexion.Open()
                comando.ExecuteNonQuery()
            End Using
        End If
        Dim escucha As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        escucha.Start()
        Console.WriteLine("ServidorSQL escuchando en 127.0.0.1:" & args(0))
        Do
            Dim cliente As TcpClient = escucha.AcceptTcpClient()
            Dim hilo As New Threading.Thread(Sub() Atender(cliente, sCadena))
            hilo.IsBackground = True
            hilo.Start()
        Loop
    End Sub

    Private Sub Atender(ByVal cliente As TcpClient, ByVal sCadena As String)
        Dim tipo As Byte
        Dim datos As Byte()
        Using flujo As NetworkStream = cliente.GetStream(), conexion As New SqliteConnection(sCadena)
            conexion.Open()
            Try
                Do
                    datos = LeerMensaje(flujo, tipo)
                    Select Case tipo
                        Case &H12 : Enviar(flujo, RespuestaPrelogin())
                        Case &H10 : Enviar(flujo, RespuestaLogin(datos))
                        Case &H1 : Enviar(flujo, EjecutarLote(conexion, datos))
                    End Select
                Loop
            Catch ex As EndOfStreamException
                ' The client closed the connection.
            Catch ex As IOException
            End Try
        End Using
        cliente.Close()
    End Sub

    ' Joins the packets of one message; the last one carries status bit 0x01 (EOM). Other status
    ' bits, such as the reset of a pooled connection, need nothing here.
    Private Function LeerMensaje(ByVal flujo As Stream, ByRef tipo As Byte) As Byte()
        Dim mensaje As New MemoryStream
        Dim encabezado(7) As Byte
        Do
            flujo.ReadExactly(encabezado, 0, 8)
            tipo = encabezado(0)
            Dim cuerpo((encabezado(2) * 256 + encabezado(3)) - 9) As Byte
            flujo.ReadExactly(cuerpo, 0, cuerpo.Length)
            mensaje.Write(cuerpo, 0, cuerpo.Length)
        Loop Until (encabezado(1) And 1) = 1
        Return mensaje.ToArray()
    End Function

    ' Sends a reply as packets of type 0x04 (tabular result).
    Private Sub Enviar(ByVal flujo As Stream, ByVal respuesta As Byte())
        Dim posicion As Integer = 0
        Dim numero As Byte = 1
        Do
            Dim tramo As Integer = Math.Min(TAMANO_PAQUETE - 8, respuesta.Length - posicion)
            Dim ultimo As Boolean = posicion + tramo = respuesta.Length
            Dim encabezado As Byte() = {4, CByte(If(ultimo, 1, 0)), CByte((tramo + 8) \ 256), CByte((tramo + 8) Mod 256), 0, 0, numero, 0}
            flujo.Write(encabezado, 0, 8)
            flujo.Write(respuesta, posicion, tramo)
            posicion += tramo
            numero = CByte((numero + 1) Mod 256)
            If ultimo Then Exit Do
        Loop
        flujo.Flush()
    End Sub

    ' Options VERSION, ENCRYPTION (0x02, not supported), INSTOPT and MARS, then their data.
    Private Function RespuestaPrelogin() As Byte()
        Return New Byte() {0, 0, 21, 0, 6, 1, 0, 27, 0, 1, 2, 0, 28, 0, 1, 4, 0, 29, 0, 1, &HFF,
                           15, 0, 7, &HD0, 0, 0, 2, 0, 0}
    End Function

    Private Function RespuestaLogin(ByVal login As Byte()) As Byte()
        Dim salida As New MemoryStream
        ' ibDatabase and cchDatabase stand at offset 68 of the LOGIN7 record.
        Dim sBase As String = Encoding.Unicode.GetString(login, BitConverter.ToUInt16(login, 68), 2 * BitConverter.ToUInt16(login, 70))
        CambioDeEntorno(salida, 1, Texto8(sBase), Texto8("master"))
        CambioDeEntorno(salida, 7, Bytes8(COLACION), New Byte() {0})
        CambioDeEntorno(salida, 4, Texto8(TAMANO_PAQUETE.ToString()), Texto8(TAMANO_PAQUETE.ToString()))
        Dim acuse As New MemoryStream
        acuse.WriteByte(1)
        acuse.Write(New Byte() {&H74, 0, 0, 4}, 0, 4)
        Escribir(acuse, Texto8("ServidorSQL"))
        acuse.Write(New Byte() {15, 0, 7, &HD0}, 0, 4)
        salida.WriteByte(&HAD)
        Escribir(salida, BitConverter.GetBytes(CUShort(acuse.Length)))
        Escribir(salida, acuse.ToArray())
        Fin(salida, 0, 0)
        Return salida.ToArray()
    End Function

    Private Sub CambioDeEntorno(ByVal salida As Stream, ByVal tipo As Byte, ByVal nuevo As Byte(), ByVal anterior As Byte())
        salida.WriteByte(&HE3)
        Escribir(salida, BitConverter.GetBytes(CUShort(1 + nuevo.Length + anterior.Length)))
        salida.WriteByte(tipo)
        Escribir(salida, nuevo)
        Escribir(salida, anterior)
    End Sub

    ' The batch starts with ALL_HEADERS, whose first four bytes give its length; the SQL follows in
    ' UTF-16. Each result set goes back as COLMETADATA, one ROW per row and DONE with its row count.
    Private Function EjecutarLote(ByVal conexion As SqliteConnection, ByVal datos As Byte()) As Byte()
        Dim salida As New MemoryStream
        Dim iEncabezados As Integer = BitConverter.ToInt32(datos, 0)
        Dim sSQL As String = Encoding.Unicode.GetString(datos, iEncabezados, datos.Length - iEncabezados)
        Try
            Using comando As New SqliteCommand(sSQL, conexion), lector As SqliteDataReader = comando.ExecuteReader()
                Do
                    If lector.FieldCount > 0 Then
                        EscribirResultado(salida, lector)
                    End If
                Loop While lector.NextResult()
                If lector.RecordsAffected >= 0 Then
                    Fin(salida, &H10, lector.RecordsAffected)
                Else
                    Fin(salida, 0, 0)
                End If
            End Using
        Catch ex As SqliteException
            salida.SetLength(0)
            EscribirError(salida, ex.Message)
            Fin(salida, &H2, 0)
        End Try
        Return salida.ToArray()
    End Function

    ' SQLite types each value, not each column: a column whose values are all integers goes as
    ' bigint, all numbers as float, anything else (or no value at all) as nvarchar.
    Private Sub EscribirResultado(ByVal salida As Stream, ByVal lector As SqliteDataReader)
        Dim filas As New List(Of Object())
        Dim tipos(lector.FieldCount - 1) As Type
        Dim i As Integer
        While lector.Read()
            Dim valores(lector.FieldCount - 1) As Object
            lector.GetValues(valores)
            filas.Add(valores)
            For i = 0 To valores.Length - 1
                tipos(i) = Combinar(tipos(i), valores(i))
            Next
        End While

        salida.WriteByte(&H81)
        Escribir(salida, BitConverter.GetBytes(CUShort(lector.FieldCount)))
        For i = 0 To lector.FieldCount - 1
            If tipos(i) Is Nothing Then tipos(i) = GetType(String)
            ' UserType 0, then Flags with the column nullable.
            Escribir(salida, New Byte() {0, 0, 0, 0, 1, 0})
            If tipos(i) Is GetType(Long) Then
                Escribir(salida, New Byte() {&H26, 8})
            ElseIf tipos(i) Is GetType(Double) Then
                Escribir(salida, New Byte() {&H6D, 8})
            Else
                Escribir(salida, New Byte() {&HE7, &H40, &H1F})
                Escribir(salida, COLACION)
            End If
            Escribir(salida, Texto8(lector.GetName(i)))
        Next

        For Each valores As Object() In filas
            salida.WriteByte(&HD1)
            For i = 0 To valores.Length - 1
                If TypeOf valores(i) Is DBNull Then
                    Escribir(salida, If(tipos(i) Is GetType(String), New Byte() {&HFF, &HFF}, New Byte() {0}))
                ElseIf tipos(i) Is GetType(Long) Then
                    salida.WriteByte(8)
                    Escribir(salida, BitConverter.GetBytes(CLng(valores(i))))
                ElseIf tipos(i) Is GetType(Double) Then
                    salida.WriteByte(8)
                    Escribir(salida, BitConverter.GetBytes(Convert.ToDouble(valores(i))))
                Else
                    Dim texto As Byte() = Encoding.Unicode.GetBytes(Convert.ToString(valores(i), Globalization.CultureInfo.InvariantCulture))
                    Escribir(salida, BitConverter.GetBytes(CUShort(texto.Length)))
                    Escribir(salida, texto)
                End If
            Next
        Next
        Fin(salida, &H11, filas.Count)
    End Sub

    Private Function Combinar(ByVal anterior As Type, ByVal valor As Object) As Type
        If TypeOf valor Is DBNull Then Return anterior
        Dim actual As Type = If(TypeOf valor Is Long OrElse TypeOf valor Is Double, valor.GetType(), GetType(String))
        If anterior Is Nothing OrElse anterior Is actual Then Return actual
        If anterior IsNot GetType(String) AndAlso actual IsNot GetType(String) Then Return GetType(Double)
        Return GetType(String)
    End Function

    ' ERROR token with class 16, so that SqlClient raises a SqlException with SQLite's message.
    Private Sub EscribirError(ByVal salida As Stream, ByVal sMensaje As String)
        Dim cuerpo As New MemoryStream
        Escribir(cuerpo, BitConverter.GetBytes(50000))
        cuerpo.WriteByte(1)
        cuerpo.WriteByte(16)
        Escribir(cuerpo, BitConverter.GetBytes(CUShort(sMensaje.Length)))
        Escribir(cuerpo, Encoding.Unicode.GetBytes(sMensaje))
        Escribir(cuerpo, Texto8("ServidorSQL"))
        cuerpo.WriteByte(0)
        Escribir(cuerpo, BitConverter.GetBytes(1))
        salida.WriteByte(&HAA)
        Escribir(salida, BitConverter.GetBytes(CUShort(cuerpo.Length)))
        Escribir(salida, cuerpo.ToArray())
    End Sub

    ' DONE token: status (0x01 more, 0x02 error, 0x10 count valid), current command, row count.
    Private Sub Fin(ByVal salida As Stream, ByVal estado As UShort, ByVal filas As Long)
        salida.WriteByte(&HFD)
        Escribir(salida, BitConverter.GetBytes(estado))
        Escribir(salida, BitConverter.GetBytes(CUShort(0)))
        Escribir(salida, BitConverter.GetBytes(filas))
    End Sub

    ' B_VARCHAR: its length in characters in one byte, then UTF-16.
    Private Function Texto8(ByVal sTexto As String) As Byte()
        Dim texto As Byte() = Encoding.Unicode.GetBytes(sTexto)
        Return Bytes8(texto, sTexto.Length)
    End Function

    Private Function Bytes8(ByVal datos As Byte(), Optional ByVal iLongitud As Integer = -1) As Byte()
        Dim resultado(datos.Length) As Byte
        resultado(0) = CByte(If(iLongitud < 0, datos.Length, iLongitud))
        datos.CopyTo(resultado, 1)
        Return resultado
    End Function

    Private Sub Escribir(ByVal salida As Stream, ByVal datos As Byte())
        salida.Write(datos, 0, datos.Length)
    End Sub
End Module
