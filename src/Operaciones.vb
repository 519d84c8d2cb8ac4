Imports System.Web.UI.WebControls
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Web.UI

''' <summary>
''' Helpers over one table of a DataSet. Each table argument is a string: a numeric string such as
''' "2" selects the table by index, and any other string selects it by name.
''' </summary>
Public Class OperacionDataSet
    ''LIMPIAR UN DATASET
    Public Function LimpiarDataSet(ByVal Ds_General As DataSet, ByVal int_NoTabla As Integer) As DataSet
        If Not Ds_General Is Nothing AndAlso Ds_General.Tables.Count > 0 Then
            If Not Ds_General.Tables(int_NoTabla) Is Nothing AndAlso Ds_General.Tables(int_NoTabla).Rows.Count > 0 Then
                Ds_General.Tables(int_NoTabla).Rows.Clear()
            End If
        End If

        Return Ds_General
    End Function

    Public Function ImportarSeleccionadosDeDataSet(ByVal Ds_General As DataSet, ByVal str_NoTabla As String, ByVal str_Seleccionado As String, ByVal Str_NomCampo As String) As DataSet
        Dim Dv_Consulta As DataView
        Dim drv As DataRowView
        Dim Dt_Temporal As New DataTable
        Dim No_Tabla

        No_Tabla = New Object
        Dim obj_Funcion As New Validaciones()
        Try
            If IsNumeric(str_NoTabla) = True Then
                No_Tabla = CInt(str_NoTabla)
            Else
                No_Tabla = str_NoTabla
            End If

            'VLIDAR SI EXISTE LA TABLA DEISEADA EN EL DATASET
            If obj_Funcion.ExisteInfoEnDATASET(Ds_General, No_Tabla) = True Then
                ' The filter value is inserted into the expression as given. A text value must
                ' arrive already quoted, for example "'A'". This filter stays on the source
                ' table's DefaultView after the method returns.
                Dv_Consulta = Ds_General.Tables.Item(No_Tabla).DefaultView
                Dv_Consulta.RowFilter = Str_NomCampo & " = " & str_Seleccionado

                'COPIAR LA ESTRUTURA DE LA TABLA VACIA
                Dt_Temporal = Ds_General.Tables.Item(No_Tabla).Clone()

                'OBTENER LOS REGISTROS QUE COSUMEN EL FILTRO
                For Each drv In Dv_Consulta
                    'COPIAR SOLO LOS REGISTROS QUE COSUMEN EL FILTRO
                    Dt_Temporal.ImportRow(drv.Row)
                Next

                'SE REINICIAN LAS FILAS DE LA TABLA DE ORIGEN
                Ds_General.Tables.Item(No_Tabla).Rows.Clear()

                'OBTENER LAS FIALRAS DE LA TABLA TEMPORAL
                Dv_Consulta = Dt_Temporal.DefaultView
                Dv_Consulta.RowFilter = Str_NomCampo & " = " & str_Seleccionado

                'IMPORTAR LAS FILAS FILTRADAS DE LA TABLA TEMPORAL A A LA TABLA PRINCIPAL
                For Each drv In Dv_Consulta
                    ' Only the rows that passed the filter are copied back, so the source table
                    ' ends up holding just the selected rows.
                    Ds_General.Tables.Item(No_Tabla).ImportRow(drv.Row)
                Next
            End If

            ' If any step throws, the Catch is empty and the function returns Nothing.
            Return Ds_General
        Catch objError As Exception
        End Try
    End Function

    ''Para marcar todos los renglones seleccionables
    Public Function MarcarSeleccionadosEnDataSet(ByVal Ds_General As DataSet, ByVal str_Tabla As String, ByVal str_IdNomCampo As String, ByVal str_NomCampoSelec As String, ByVal Dg_General As GridView, ByVal int_PosIdGrid As Integer, ByVal int_IndicePosGridObj As Integer, ByVal int_TipoObjeto As Integer) As DataSet
        Dim dg_Item As GridViewRow        'REGISRO DEL DATAGRID
        Dim No_Tabla        'NUMERO DE LA TABLA EN EL DATASET
        Dim Dv_Consulta As DataView         'VISTA DEL DATATABLE
        If IsNumeric(str_Tabla) = True Then
            No_Tabla = CInt(str_Tabla)
        Else
            No_Tabla = str_Tabla
        End If

        Dv_Consulta = Ds_General.Tables.Item(No_Tabla).DefaultView
        For Each dg_Item In Dg_General.Rows
            ' One table row is looked up per grid row, matching the id column to the cell text as
            ' a quoted string.
            Dv_Consulta.RowFilter = "" & str_IdNomCampo & "='" & dg_Item.Cells(int_PosIdGrid).Text & "'"
            ' Only a unique match is updated. Zero or several matches leave the table unchanged,
            ' as does any int_TipoObjeto other than 1 or 2.
            If Dv_Consulta.Count = 1 Then
                Select Case int_TipoObjeto
                    Case 1
                        ' The cell must hold the CheckBox (or, for type 2, the RadioButton) at
                        ' position 1 of its control collection, or the cast fails.
                        If CType(dg_Item.Cells(int_IndicePosGridObj).Controls(1), CheckBox).Checked = True Then
                            Dv_Consulta(0).Row(str_NomCampoSelec) = True
                        Else
                            Dv_Consulta(0).Row(str_NomCampoSelec) = False
                        End If
                    Case 2
                        If CType(dg_Item.Cells(int_IndicePosGridObj).Controls(1), RadioButton).Checked = True Then
                            Dv_Consulta(0).Row(str_NomCampoSelec) = True
                        Else
                            Dv_Consulta(0).Row(str_NomCampoSelec) = False
                        End If
                End Select
            End If
        Next
        ' The filter is cleared so the shared DefaultView shows every row again.
        Dv_Consulta.RowFilter = ""
        'REGRESA EL DATASET CON LOS ELEMENTOS SELECCIONADOS MARCADOS
        Return Ds_General
    End Function
    ''Para marcar un renglon seleccionable
    Public Function MarcarSeleccionadosEnDataGrid(ByVal Ds_General As DataSet, ByVal str_Tabla As String, ByVal str_IdNomCampo As String, ByVal str_NomCampoSelec As String, ByVal Dg_General As GridView, ByVal int_PosIdGrid As Integer, ByVal int_IndicePosGridObj As Integer, ByVal int_TipoObjeto As Integer)
        ' This is the reverse of MarcarSeleccionadosEnDataSet: it copies the stored flags onto the
        ' grid controls.
        Dim dg_Item As GridViewRow        'DATAGRID
        Dim No_Tabla        'NUMERO DE LA TABLA EN EL DATASET
        Dim Dv_Consulta As DataView
        Dim obj_Funcion As New Validaciones()
        If IsNumeric(str_Tabla) = True Then
            No_Tabla = CInt(str_Tabla)
        Else
            No_Tabla = str_Tabla
        End If

        'VLIDAR SI EXISTE LA TABLA DEISEADA EN EL DATASET
        If obj_Funcion.ExisteInfoEnDATASET(Ds_General, No_Tabla) = True Then
            Dv_Consulta = Ds_General.Tables.Item(No_Tabla).DefaultView
            For Each dg_Item In Dg_General.Rows
                Dv_Consulta.RowFilter = "" & str_IdNomCampo & "='" & dg_Item.Cells(int_PosIdGrid).Text & "'"
                If Dv_Consulta.Count = 1 Then
                    ' A null flag leaves the grid control as it was.
                    If Not Dv_Consulta(0).Row.IsNull(str_NomCampoSelec) Then
                        Select Case int_TipoObjeto
                            Case 1
                                If Dv_Consulta(0).Row(str_NomCampoSelec) = True Then
                                    CType(dg_Item.Cells(int_IndicePosGridObj).Controls(1), CheckBox).Checked = True
                                Else
                                    CType(dg_Item.Cells(int_IndicePosGridObj).Controls(1), CheckBox).Checked = False
                                End If
                            Case 2
                                If Dv_Consulta(0).Row(str_NomCampoSelec) = True Then
                                    CType(dg_Item.Cells(int_IndicePosGridObj).Controls(1), RadioButton).Checked = True
                                Else
                                    CType(dg_Item.Cells(int_IndicePosGridObj).Controls(1), RadioButton).Checked = False
                                End If
                        End Select
                    End If
                End If
            Next
        End If
        ' Dv_Consulta is still Nothing when the table check fails, so the reset must be guarded.
        If Not Dv_Consulta Is Nothing Then
            Dv_Consulta.RowFilter = ""
        End If
    End Function

    ''Filtrado de elementos sin repeticiones
    Public Function FiltradoNoRepetidosEnDataSet(ByVal ds_General As DataSet, ByVal str_Tabla As String, ByVal str_IdNomCampo As String) As DataSet
        ' Returns a new DataSet holding one table with the source columns. The source rows are
        ' left in place.
        Dim ds_Temp As New DataSet
        Dim str_Actual As String
        Dim str_Sig As String

        Dim No_Tabla
        Dim dt_DataSet As DataTable
        Dim Dv_DataSet As DataView
        Dim drv_fila As DataRowView

        If IsNumeric(str_Tabla) = True Then
            No_Tabla = CInt(str_Tabla)
        Else
            No_Tabla = str_Tabla
        End If

        'copiar la estructura
        dt_DataSet = ds_General.Tables.Item(No_Tabla).Clone()
        Dv_DataSet = ds_General.Tables.Item(No_Tabla).DefaultView

        If Not ds_General Is Nothing Then
            If ds_General.Tables.Item(No_Tabla).Rows.Count > 0 Then
                ' Sorting on the key places equal keys next to each other, so only the first row
                ' of each run is kept. For example, keys A, A, B give rows for A and B. The sort
                ' stays on the source's DefaultView.
                Dv_DataSet.Sort = str_IdNomCampo
                For Each drv_fila In Dv_DataSet
                    str_Sig = CType(drv_fila(str_IdNomCampo), String)
                    If str_Actual Is Nothing OrElse str_Actual <> str_Sig Then
                        str_Actual = str_Sig
                        dt_DataSet.ImportRow(drv_fila.Row) 'copiar fila a fila
                    End If
                Next
            End If
        End If

        'obtener los datos de la tabla temporal  con los datos de la primera tabla filtrados que ya no contienen registros con columnas repetidas
        ds_Temp.Tables.Add(dt_DataSet)
        Return ds_Temp
    End Function


    ''Para ordenamiento es necesario crear una dataview
    Public Function OrdenarEnDataSet(ByVal ds_General As DataSet, ByVal str_Tabla As String, ByVal dg_General As GridView) As DataView
        Dim No_Tabla
        Dim Campo_A_Ordenar As String
        Dim Dv_DataView As DataView
        If IsNumeric(str_Tabla) = True Then
            No_Tabla = CInt(str_Tabla)
        Else
            No_Tabla = str_Tabla
        End If

        Dv_DataView = ds_General.Tables.Item(No_Tabla).DefaultView
        ' The grid gets the view but is not bound here, so the caller must call DataBind.
        dg_General.DataSource = Dv_DataView

        ' The sort expression is read from the grid's "SortExpr" attribute.
        Campo_A_Ordenar = dg_General.Attributes.Item("SortExpr")

        If Not Campo_A_Ordenar Is Nothing Then
            If Campo_A_Ordenar.ToString <> "" Then
                ' This is the same DefaultView already set as the grid's source, so the sort also
                ' applies to the grid.
                Dv_DataView = ds_General.Tables.Item(No_Tabla).DefaultView
                Dv_DataView.Sort = Campo_A_Ordenar.ToString()
                Return Dv_DataView
            End If
        End If

        Return Dv_DataView
    End Function

    ''Para ordenamiento necesita forzosamente tres parametros
    Public Function OrdenaColumnaEnDataSet(ByVal MyDataSet As DataSet, ByVal str_Tabla As String, ByVal CampoAOrdenar As String, ByVal OrdenarAscendente As Boolean) As DataView
        Dim No_Tabla
        Dim CampoOrdenar As String
        Dim Dv_DataView As DataView
        Dim ordenCrit As String
        If OrdenarAscendente Then
            ordenCrit = "ASC"
        Else
            ordenCrit = "DESC"
        End If
        If IsNumeric(str_Tabla) = True Then
            No_Tabla = CInt(str_Tabla)
        Else
            No_Tabla = str_Tabla
        End If
        Dv_DataView = MyDataSet.Tables.Item(No_Tabla).DefaultView

        CampoOrdenar = CampoAOrdenar

        If Not CampoOrdenar Is Nothing Then
            If CampoOrdenar.ToString <> "" Then
                Dv_DataView = MyDataSet.Tables.Item(No_Tabla).DefaultView
                ' The sort expression is the field plus direction, for example "Nombre DESC". An
                ' empty field leaves the view's sort as it was.
                Dv_DataView.Sort = CampoOrdenar.ToString() & " " & ordenCrit
                Return Dv_DataView
            End If
        End If
        Return Dv_DataView
    End Function
    ''ELIMINAR DE DATASET
    Public Function EliminarElementoEnDataSet(ByVal ds_General As DataSet, ByVal str_Tabla As String, ByVal Campo_En_DataSet As String, ByVal Informacion_Busqueda As String) As DataSet
        Dim No_Tabla
        Dim i As Integer = 0

        If IsNumeric(str_Tabla) = True Then
            No_Tabla = CInt(str_Tabla)
        Else
            No_Tabla = str_Tabla
        End If

        'RECORRER EL DATASET PARA BUSCAR LA LLAVE DEL ELEMENTO SELECCIONADO
        For i = 0 To ds_General.Tables.Item(No_Tabla).Rows.Count - 1
            ' Only the first matching row is removed.
            If ds_General.Tables.Item(No_Tabla).Rows(i).Item(Campo_En_DataSet) = Informacion_Busqueda Then
                'BORRAR EL ELEMENTO DE LA LISTA
                ds_General.Tables.Item(No_Tabla).Rows.Remove(ds_General.Tables.Item(No_Tabla).Rows(i))
                ' Leaving the loop is required: Remove shifts the later rows down, while the loop
                ' bound was fixed before removal. Remove also drops the row outright, so no
                ' deleted state is left for an adapter update.
                Exit For
            End If
        Next i
        Return ds_General
    End Function
End Class

''' <summary>
''' Failures are returned as data, not thrown: CreaDataSetError is called with "0" and the exception
''' message.
''' </summary>
Public Class Operaciones_SQL
    ''Funciones para SQL
    Public Function TraeDataSetSQL(ByVal strSQL As String, ByVal strCadenaConexion As String) As DataSet
        Dim scSqlConexion As SqlConnection    'OBJETO DE CONEXION A mSQL SERVER
        Dim scSqlComando As New SqlCommand       'Sql Command 
        Dim daSqlAdaptador As SqlDataAdapter     'SqlData Adaptador para leer
        Dim comandoSQL As String                 'cadena de consulta SQL
        Dim dsDataset As New DataSet             'DataSet donde dar la solicitud
        ' Definir la funcion del objeto Validaciones para su uso
        Dim obj_Funcion As New Validaciones
        ' A connection that failed to open is still returned. Fill opens a closed connection
        ' itself, so the connection error surfaces there and is caught.
        scSqlConexion = AbrirConexionSql(strCadenaConexion)
        Try
            comandoSQL = strSQL
            scSqlComando = New SqlCommand(comandoSQL, scSqlConexion)
            daSqlAdaptador = New SqlDataAdapter(scSqlComando)
            daSqlAdaptador.Fill(dsDataset)
            scSqlConexion.Close()

            dsDataset = obj_Funcion.VerificaExistenciaCampoError(dsDataset)
            Return dsDataset
        Catch objError As Exception
            scSqlConexion.Close()
            Return obj_Funcion.CreaDataSetError("0", objError.Message.ToString())
        End Try
    End Function
    ' Para ejecutar sentencias que devuelven un solo valor
    Public Function EjecutaQuerySQL(ByVal strSQL As String, ByVal strCadenaConexion As String) As DataSet
        Dim scSqlConexion As New SqlConnection
        Dim scSqlComando As New SqlCommand
        Dim dsDataset As New DataSet             'DataSet donde dar la solicitud
        ' Definir la funcion del objeto Validaciones para su uso
        Dim obj_Funcion As New Validaciones
        Dim intResultadoScalar As Integer = 0
        Try
            scSqlConexion = AbrirConexionSql(strCadenaConexion)
            ' A connection that failed to open is opened again so that its error is the one reported.
            If scSqlConexion.State <> ConnectionState.Open Then scSqlConexion.Open()
            scSqlComando = New SqlCommand(strSQL, scSqlConexion)
            ' ExecuteScalar reads the first column of the first row. With no rows it yields
            ' Nothing, which converts to 0. A null or non-numeric value throws and is reported as
            ' an error.
            intResultadoScalar = Convert.ToInt32(scSqlComando.ExecuteScalar)
            scSqlConexion.Close()
            ' On success the code is "1" and the scalar is passed as text.
            dsDataset = obj_Funcion.CreaDataSetError("1", intResultadoScalar.ToString())
            Return dsDataset
        Catch objError As Exception
            scSqlConexion.Close()
            dsDataset = obj_Funcion.CreaDataSetError("0", objError.Message)
            Return dsDataset
        End Try
    End Function

    ''GENERAL SQL SEVER
    Private Function AbrirConexionSql(ByVal sCadenaConexion As String) As SqlConnection
        Dim sConexion As String = sCadenaConexion
        Dim scSqlConexion As SqlConnection = New SqlConnection(sConexion)
        Try
            ' Open errors are discarded here. The caller's next command or Open raises them instead.
            scSqlConexion.Open()
        Catch objError As Exception
        End Try
        Return scSqlConexion
    End Function
End Class
