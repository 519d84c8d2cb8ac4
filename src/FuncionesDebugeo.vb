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
            ' The connection string comes from My.Settings, so a host's .config can point it elsewhere.
            ' EjecutaQuerySQL does not throw: a failure comes back as "0" and its message.
            Dim dr_Resultado As DataRow = OP_SQL.EjecutaQuerySQL(sSQL, My.Settings.CadenaConexionDebugeo).Tables(0).Rows(0)
            If dr_Resultado.Item("DsCancelado") = "1" Then
                IngresarAccion = ""
            Else
                IngresarAccion = dr_Resultado.Item("DsDescError")
            End If
        Catch ex As Exception
            IngresarAccion = ex.Message.ToString
        End Try

    End Function

End Class
