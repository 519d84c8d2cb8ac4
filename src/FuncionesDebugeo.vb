Public Class FuncionesDebugeo
    ''' <summary>
    ''' Returns an empty string on success or the exception message on failure. Errors are not
    ''' rethrown.
    ''' </summary>
    Public Function IngresarAccion(ByVal sEtiqueta As String, ByVal sMensaje As String)
        Dim sFecha, sHora As String
        Dim sSQL As String
        Dim OP_SQL As New Operaciones_SQL
        Try
            ' Date and time are stored as text, for example "20240105" and "140509".
            sFecha = Date.Today.ToString("yyyyMMdd")
            sHora = Date.Now.ToString("HHmmss")
            sSQL = "Insert into Acciones (Etiqueta, Mensaje, Fecha, Hora ) values ( '" + Replace(sEtiqueta, "'", "''") + "' , '" + Replace(sMensaje, "'", "''") + "' , '" + sFecha + "' , '" + sHora + "')"
            OP_SQL.EjecutaQuerySQL(sSQL, "SERVER=203.0.113.10;User ID=sa;PWD=<password>;Initial Catalog=Sistemas")
            IngresarAccion = ""
        Catch ex As Exception
            IngresarAccion = ex.Message.ToString
        End Try

    End Function

End Class
