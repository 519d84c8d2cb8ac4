Imports System.Text.RegularExpressions

Public Class Validaciones

    ''' <summary>
    ''' obj_NoTabla is a table index, numeric text such as "0" included, which must be below
    ''' Tables.Count, or a table name; a name that is not there gives False. The Count &gt; 0 test
    ''' only covers a DataSet with no tables.
    ''' </summary>
    Public Function ExisteInfoEnDATASET(ByVal ds_Informacion As DataSet, ByVal obj_NoTabla As Object) As Boolean

        If IsNumeric(obj_NoTabla) Then
            obj_NoTabla = CInt(obj_NoTabla)
        End If

        '- Aquí verificamos que o no existen registros en el DATASET
        If Not ds_Informacion Is Nothing _
        AndAlso ds_Informacion.Tables.Count > 0 _
        AndAlso Not ds_Informacion.Tables(obj_NoTabla) Is Nothing _
        AndAlso ds_Informacion.Tables(obj_NoTabla).Rows.Count > 0 Then
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Expects the CheckBox or RadioButton at index 1 of the cell's Controls. Any other
    ''' int_TipoObjeto value checks nothing and returns False.
    ''' </summary>
    Public Function VerificarSeleccionEnDATAGRID(ByVal Dg_General As System.Web.UI.WebControls.GridView, ByVal Int_IndiceColumna As Integer, ByVal int_TipoObjeto As Integer) As Boolean

        '-----------------------------------------------------------------------------------------------------
        '- Esta Funcion verifica que Al Menos un Objeto del .Net de Tipo:
        '- Checkbox, Radiobox esté seleccionado en el DATAGRID Para poder Continuar con la aplicación
        '-----------------------------------------------------------------------------------------------------

        ''Declaracion de Objetos---------------------------
        Dim Registro As System.Web.UI.WebControls.GridViewRow

        ''Declaracion de Variables------------------------
        Dim bl_SeSeleccionoAlMenosUno As Boolean = False
        '--------------------------------------------------	

        ''Según sea el tipo de objeto--------------------------------------------------------------------------------------------
        For Each Registro In Dg_General.Rows
            Select Case int_TipoObjeto
                '- Tipo 1: CheckBox
                Case 1

                    'SE instancia en la fila la Columna Ó Indice Int_IndiceColumna
                    'FINALMENTE SE USA LA PROPIEDAD CHECKED DEL OBJETO instanciado...

                    If CType(Registro.Cells(Int_IndiceColumna).Controls(1), System.Web.UI.WebControls.CheckBox).Checked Then bl_SeSeleccionoAlMenosUno = True

                    '- Tipo 2: radiobox 
                Case 2

                    If CType(Registro.Cells(Int_IndiceColumna).Controls(1), System.Web.UI.WebControls.RadioButton).Checked Then bl_SeSeleccionoAlMenosUno = True

            End Select
        Next

        '- Si se seleccionó al menos un objeto de tipo Check o Radio.
        If bl_SeSeleccionoAlMenosUno = True Then

            '- Habrá que importarnos un njmc qué seleccionaron... es NECESARIO Para Seguir...
            Return True

        End If

        Return False

    End Function

    ''' <summary>
    ''' Returns the number of checked rows, 0 when none are checked, or -1 when any row lookup or
    ''' cast throws, so -1 must be told apart from 0 by callers.
    ''' </summary>
    Public Function VerificarSeleccionEnDATAGRID_Varios(ByVal Dg_General As System.Web.UI.WebControls.GridView, ByVal Int_IndiceColumna As Integer, ByVal int_TipoObjeto As Integer, ByVal bl_PermitirVariosSeleccionados As Boolean) As Integer

        '-----------------------------------------------------------------------------------------------------
        '- Esta Funcion cuenta cuántos Objetos del .Net de Tipo:
        '- Checkbox, Radiobox están seleccionados en el DATAGRID
        '-----------------------------------------------------------------------------------------------------

        ''Declaracion de Objetos---------------------------
        Dim Registro As System.Web.UI.WebControls.GridViewRow

        ''Declaracion de Variables------------------------
        Dim int_SeSeleccionaronVarios As Integer = 0
        '--------------------------------------------------

        Try

            ''Según sea el tipo de objeto--------------------------------------------------------------------------------------------
            For Each Registro In Dg_General.Rows
                Select Case int_TipoObjeto
                    '- Tipo 1: CheckBox
                    Case 1
                        'SE instancia en la fila la Columna Ó Indice Int_IndiceColumna
                        'FINALMENTE SE USA LA PROPIEDAD CHECKED DEL OBJETO instanciado...

                        If CType(Registro.Cells(Int_IndiceColumna).Controls(1), System.Web.UI.WebControls.CheckBox).Checked Then int_SeSeleccionaronVarios = int_SeSeleccionaronVarios + 1

                        '- Tipo 2: radiobox 
                    Case 2
                        If CType(Registro.Cells(Int_IndiceColumna).Controls(1), System.Web.UI.WebControls.RadioButton).Checked Then int_SeSeleccionaronVarios = int_SeSeleccionaronVarios + 1

                End Select
            Next

            '- Si no se seleccionó el objeto de tipo Check o Radio.
            If int_SeSeleccionaronVarios = 0 Then
                Return int_SeSeleccionaronVarios

            Else
                '- Si no se tienen que seleccionar varios o dejan hacer lo usuarios..
                If bl_PermitirVariosSeleccionados = False Then
                    Return int_SeSeleccionaronVarios

                Else
                    Return int_SeSeleccionaronVarios

                End If
            End If

        Catch ex As Exception

            Return -1

        End Try


    End Function

    Public Function VerificaExistenciaCampo(ByVal Ds_General As DataSet, ByVal str_Tabla As String, ByVal Str_Campo As String) As Boolean

        '- Esta función se encarga de Verificar la existencia de un Campo en el Dataset...
        '- Entra Ds_General As DataSet Donde se va Buscar El Campo
        '- También GUARDA la Tabla donde debe buscarse Str_Tabla
        '- Y finalmente el CAMPO de la tabla a buscarse Str_Campo
        '- Sale Boolean según sea la existencia o no del campo.

        Dim ex As Exception
        Dim obj_Tabla As Object

        ''Código de Formato...
        If IsNumeric(str_Tabla) Then
            ' A numeric string is turned into an Integer so that "0" selects the first table by
            ' position rather than a table named "0".
            obj_Tabla = CInt(str_Tabla)

        Else
            obj_Tabla = str_Tabla

        End If

        ' "Exists" means the column is present in the first row and its value has a nonzero
        ' length. An empty value falls through to the default False. A missing table, missing
        ' column or empty table throws and also yields False.
        Try
            '- Aquí se busca el campo necesario en el dataset
            If Len(Ds_General.Tables(obj_Tabla).Rows(0).Item(Str_Campo)) Then
                Return True

            End If

        Catch ex

            Return False

        End Try

    End Function

    ''' <summary>
    ''' Same as the five-argument overload with bl_ValidaEspacio True, so an empty amount is
    ''' rejected. The result array holds "1" or "-1" in (0) and the message in (1), with "--" on
    ''' success.
    ''' </summary>
    Public Function ValidaCantidad(ByVal str_Cantidad As String, ByVal bl_ValidaCero As Boolean, ByVal bl_ValidaNegativos As Boolean, ByVal bl_ValidaPuntoDecimal As Boolean) As String()
        '- Crea un vector donde se regresará desde esta WebForm lo siguiente
        Dim Vector_Validacion(2) As String
        'Preparamos la salida de la información
        Vector_Validacion(0) = "1" : Vector_Validacion(1) = "--"

        '- Esta función se encarga de Validar las Cantidades que los usuarios pueden meter
        Vector_Validacion = ValidacionCantidad(str_Cantidad, bl_ValidaCero, bl_ValidaNegativos, bl_ValidaPuntoDecimal, True)

        '- Regresamos la respuesta...
        ValidaCantidad = Vector_Validacion

    End Function

    Public Function ValidaCantidad(ByVal str_Cantidad As String, ByVal bl_ValidaCero As Boolean, ByVal bl_ValidaNegativos As Boolean, ByVal bl_ValidaPuntoDecimal As Boolean, ByVal bl_ValidaEspacio As Boolean) As String()
        '- Crea un vector donde se regresará desde esta WebForm lo siguiente
        Dim Vector_Validacion(2) As String
        'Preparamos la salida de la información
        Vector_Validacion(0) = "1" : Vector_Validacion(1) = "--"


        '- Esta función se encarga de Validar las Cantidades que los usuarios pueden meter

        Vector_Validacion = ValidacionCantidad(str_Cantidad, bl_ValidaCero, bl_ValidaNegativos, bl_ValidaPuntoDecimal, bl_ValidaEspacio)

        '- Regresamos la respuesta...
        ValidaCantidad = Vector_Validacion

    End Function

    Private Function ValidacionCantidad(ByVal str_Cantidad As String, ByVal bl_ValidaCero As Boolean, ByVal bl_ValidaNegativos As Boolean, ByVal bl_ValidaPuntoDecimal As Boolean, ByVal bl_ValidaEspacio As Boolean) As String()
        '- Crea un vector donde se regresará desde esta WebForm lo siguiente
        Dim Vector_Validacion(2) As String
        'Preparamos la salida de la información
        Vector_Validacion(0) = "1" : Vector_Validacion(1) = "--"

        '- VARIABLES DE CONTROL DE FLUJO
        Dim Int_Posición As Integer
        Dim Int_Control As Integer = 1

        ' Steps 1 to 6 run in order and the first failing step ends the loop, so exactly one
        ' message comes back. Example: with bl_ValidaEspacio False, an empty string skips step 1
        ' and fails at step 3 with "Cantidad Invalida" instead of "Debe Existir Cantidad".
        While Int_Control <> 0
            Select Case Int_Control

                Case 1

                    If bl_ValidaEspacio Then
                        If str_Cantidad = "" Then
                            Vector_Validacion(0) = "-1"
                            Vector_Validacion(1) = "Debe Existir Cantidad"
                            Int_Control = 0

                        Else
                            Int_Control = Int_Control + 1

                        End If
                    Else
                        Int_Control = Int_Control + 1

                    End If

                Case 2

                    If bl_ValidaCero Then
                        ' Only the exact text "0" is rejected here. "0.0" or "00" pass this step.
                        If str_Cantidad = "0" Then
                            Vector_Validacion(0) = "-1"
                            Vector_Validacion(1) = "Cantidad CERO Invalida"
                            Int_Control = 0

                        Else
                            Int_Control = Int_Control + 1

                        End If
                    Else
                        Int_Control = Int_Control + 1

                    End If

                Case 3

                    If IsNumeric(str_Cantidad) = False Then
                        Vector_Validacion(0) = "-1"
                        Vector_Validacion(1) = "Cantidad Invalida"
                        Int_Control = 0

                    Else
                        Int_Control = Int_Control + 1

                    End If

                Case 4

                    If bl_ValidaNegativos Then
                        If Val(str_Cantidad) < 0 Then
                            Vector_Validacion(0) = "-1"
                            Vector_Validacion(1) = "Cantidades Negativas Invalidas"
                            Int_Control = 0

                        Else
                            Int_Control = Int_Control + 1

                        End If
                    Else
                        Int_Control = Int_Control + 1

                    End If

                Case 5

                    If bl_ValidaNegativos Then
                        ' Runs after the Val check in step 4 and rejects a hyphen anywhere in the
                        ' text, even where Val reads the amount as non-negative.
                        Int_Posición = InStr(str_Cantidad, "-")
                        If Int_Posición > 0 Then
                            Vector_Validacion(0) = "-1"
                            Vector_Validacion(1) = "Cantidades Negativas Invalidas"
                            Int_Control = 0

                        Else
                            Int_Control = Int_Control + 1

                        End If
                    Else
                        Int_Control = Int_Control + 1

                    End If

                Case 6

                    If bl_ValidaPuntoDecimal Then
                        Int_Posición = InStr(str_Cantidad, ".")
                        If Int_Posición > 0 Then
                            Vector_Validacion(0) = "-1"
                            Vector_Validacion(1) = "La Cantidad no debe tener Punto Decimal"

                        End If
                    End If

                    ' Step 6 is the last step, so the loop ends here whether or not a decimal
                    ' point was found. Example: "12.5" with bl_ValidaPuntoDecimal True returns
                    ' {"-1", "La Cantidad no debe tener Punto Decimal"}.
                    Int_Control = 0

            End Select
        End While

        '- Regresamos la respuesta...
        ValidacionCantidad = Vector_Validacion

    End Function


    ' ----------------------------------------------------
    '- ARMADO DE MENSAJES DE ERROR
    ' ----------------------------------------------------

    Public Function Valida_Existencia_Errores(ByVal Ds_Informacion As DataSet, ByVal int_NoTabla As Integer) As String

        ' ----------------------------------------------------
        '- Es en donde se verifica si Hay o No errores y se manejan los mensajes
        '- DEL Codigo de Errores que marca por convenio la aplicación.
        ' ----------------------------------------------------

        If ExisteInfoEnDATASET(Ds_Informacion, int_NoTabla) Then

            '- Ahora, debemos validar si el DATASET contiene o nó campo de error...
            If VerificaExistenciaCampo(Ds_Informacion, int_NoTabla, "DSCANCELADO") Then

                ' A flag of exactly 1 means the operation went through. Any other value, including
                ' text that Val reads as 0, is reported as an error using the row's DSDESCERROR
                ' text. DataTable name lookups fall back to a case-insensitive match, so the
                ' "DsCancelado" and "DsDescError" columns built in this class satisfy these
                ' uppercase names.
                If Val(Ds_Informacion.Tables(int_NoTabla).Rows(0).Item("DSCANCELADO")) <> 1 Then 'Hubo error.... Posiblemente
                    Return "ERROR: " & Ds_Informacion.Tables(int_NoTabla).Rows(0).Item("DSDESCERROR")

                Else
                    Return "@" '- No hay Error...
                End If

            Else
                Return "Operación NO Existosa. Sw no contiene Campo de Error (DSCANCELADO)"

            End If

        Else
            '- No hay Error.... Continua a desplegar... y manda informacion.
            Return "@"

        End If

    End Function

    ''' <summary>
    ''' Makes sure the first table carries a DsCancelado column so Valida_Existencia_Errores can
    ''' read it. The DataSet is changed in place and returned.
    ''' </summary>
    Public Function VerificaExistenciaCampoError(ByVal MyDataSet As DataSet) As DataSet

        Dim ObjValidaciones As New Validaciones

        '- Verifica Existencia de Campo de Error
        If ObjValidaciones.ExisteInfoEnDATASET(MyDataSet, "0") Then
            If ObjValidaciones.VerificaExistenciaCampo(MyDataSet, "0", "DsCancelado") = False Then
                If ObjValidaciones.VerificaExistenciaCampo(MyDataSet, "0", "DSCANCELADO") = False Then
                    ' A column that is there but empty in the first row is not added again.
                    If Not MyDataSet.Tables(0).Columns.Contains("DsCancelado") Then
                        MyDataSet.Tables(0).Columns.Add("DsCancelado", GetType(System.String))
                    End If
                    ' "1" is the no-error value that Valida_Existencia_Errores expects.
                    MyDataSet.Tables(0).Rows(0).Item("DsCancelado") = "1"
                End If
            End If
        Else
            If MyDataSet Is Nothing Then
                ' The replacement has the error columns but no rows, so ExisteInfoEnDATASET is
                ' False for it and Valida_Existencia_Errores returns "@".
                Return CreaCampoError()

            ElseIf MyDataSet.Tables.Count = 0 Then
                Return CreaCampoError()

            Else
                '- O, existe el DataSet , pero está Vacío, en el cual SI hay campos, pero no hay renglones..
                If Not MyDataSet.Tables(0).Columns.Contains("DsCancelado") Then
                    MyDataSet.Tables(0).Columns.Add("DsCancelado", GetType(System.String))
                End If

            End If
        End If

        Return MyDataSet

    End Function

    ''' <summary>
    ''' Builds one table with one row in the DsCancelado/DsDescError layout read by
    ''' Valida_Existencia_Errores. Pass "1" in str_Cancelado for success and any other value for an
    ''' error.
    ''' </summary>
    Public Function CreaDataSetError(ByVal str_Cancelado As String, ByVal str_Descripcion As String) As DataSet

        Dim Ds_Error As New DataSet
        Dim Dt_Error As New DataTable
        Dim Dr_Error As DataRow

        '- Crea Tabla Error
        Dt_Error.Columns.Add("DsCancelado", GetType(System.String))
        Dt_Error.Columns.Add("DsDescError", GetType(System.String))

        '- Se agrega la tabla a Ds_Error
        Ds_Error.Tables.Add(Dt_Error)

        '- Creamos el renglón para insertarlo en la tabla del Dataset...
        Dr_Error = Ds_Error.Tables(0).NewRow
        Dr_Error.Item("DsCancelado") = str_Cancelado
        Dr_Error.Item("DsDescError") = str_Descripcion

        '- Se agrega el renglón a la tabla
        Ds_Error.Tables(0).Rows.Add(Dr_Error)

        '- Regresamos la respuesta ;)
        CreaDataSetError = Ds_Error

    End Function

    Private Function CreaCampoError() As DataSet

        Dim Ds_Error As New DataSet
        Dim Dt_Error As New DataTable

        '- Crea Tabla Error
        Dt_Error.Columns.Add("DsCancelado", GetType(System.String))
        Dt_Error.Columns.Add("DsDescError", GetType(System.String))

        '- Se agrega la tabla a Ds_Error
        Ds_Error.Tables.Add(Dt_Error)

        '- Regresamos la respuesta ;)
        CreaCampoError = Ds_Error

    End Function

    ''' <summary>
    ''' Nulls are replaced in the passed DataSet itself, and that same instance is returned.
    ''' </summary>
    Public Function Eliminar_Nulos_En_Dataset(ByVal ds_General As System.Data.DataSet, ByVal str_Tabla As String) As System.Data.DataSet

        'Declaracion de Objetos
        Dim dr As DataRow
        Dim dc As DataColumn
        Dim obj_Tabla As Object

        If IsNumeric(str_Tabla) Then
            obj_Tabla = CInt(str_Tabla)
        Else
            obj_Tabla = str_Tabla
        End If

        'Declaracion de Variables
        Dim TipoColumna As String

        ' Reemplaza los valores nulos según el tipo de la columna
        For Each dr In ds_General.Tables(obj_Tabla).Rows
            For Each dc In ds_General.Tables(obj_Tabla).Columns
                If dr.IsNull(dc.ColumnName) Then
                    TipoColumna = dc.DataType.Name
                    ' Matches the CLR type name of the column. Columns of any type not listed
                    ' below, such as Int64 or Int16, keep their nulls.
                    Select Case TipoColumna
                        Case "Decimal", "Int32", "Double", "Single", "Float", "Byte"
                            dr(dc.ColumnName) = 0

                        Case "String", "Char", "nVarChar", "Memo", "Short"
                            dr(dc.ColumnName) = " "

                        Case "DateTime"
                            dr(dc.ColumnName) = "01/01/1900"

                        Case "Boolean"
                            dr(dc.ColumnName) = "False"

                    End Select
                End If
            Next
        Next

        'Regresamos el Dataset
        Eliminar_Nulos_En_Dataset = ds_General

    End Function

    Public Function ExisteElementoEnDataSet(ByVal ds_General As DataSet, ByVal str_Tabla As String, ByVal Campo_En_DataSet As String, ByVal Informacion_Busqueda As String) As Boolean

        'Declaracion de Variables
        Dim Cont_ds As Integer
        Dim obj_Tabla As Object

        If IsNumeric(str_Tabla) Then
            obj_Tabla = CInt(str_Tabla)
        Else
            obj_Tabla = str_Tabla
        End If

        For Cont_ds = 1 To ds_General.Tables(obj_Tabla).Rows.Count

            ' Rows are scanned in order and the first match ends the search; rows whose field is
            ' null are skipped. An empty table returns False.
            If Not IsDBNull(ds_General.Tables(obj_Tabla).Rows(Cont_ds - 1).Item(Campo_En_DataSet)) AndAlso ds_General.Tables(obj_Tabla).Rows(Cont_ds - 1).Item(Campo_En_DataSet) = Informacion_Busqueda Then 'Existe el elemento
                Return True

            End If

        Next

        Return False

    End Function

    Public Function RetornaValorEnDataSet(ByVal ds_General As DataSet, ByVal str_Tabla As String, ByVal CampoBusqueda_En_DataSet As String, ByVal Informacion_Busqueda As String, ByVal CampoInformacion_En_DataSet As String) As String

        'Declaracion de Variables
        Dim Cont_ds As Integer
        Dim obj_Tabla As Object

        '- Pasemos a Validar la forma de la tabla...
        Try
            If IsNumeric(str_Tabla) Then
                obj_Tabla = CInt(str_Tabla)
            Else
                obj_Tabla = str_Tabla
            End If

            For Cont_ds = 1 To ds_General.Tables(obj_Tabla).Rows.Count
                If Not IsDBNull(ds_General.Tables(obj_Tabla).Rows(Cont_ds - 1).Item(CampoBusqueda_En_DataSet)) AndAlso ds_General.Tables(obj_Tabla).Rows(Cont_ds - 1).Item(CampoBusqueda_En_DataSet) = Informacion_Busqueda Then 'Existe el elemento
                    ' Returns the value from the first matching row only. If nothing matches, the
                    ' result is "--".
                    Return ds_General.Tables(obj_Tabla).Rows(Cont_ds - 1).Item(CampoInformacion_En_DataSet)

                End If
            Next

            'No se encontró el elemento... Regresamos el guion...
            Return "--"

        Catch ex As Exception
            ' On any failure the exception text is returned in place of a value.
            Return ex.Message.ToString

        End Try

    End Function

    Public Function Valida_Email(ByVal Cadena_a_Validar As String) As Boolean

        '- Esta función se encarga de verificar si la cadena que entra corresponde o nó
        '- a un Mail...
        '- Para Mayor Info de Expresiones Regulares, Leer: http://www.regular-expressions.info/index.html.

        Dim validacionMail As String = "^([\w-\.]+)@((\[[0-9]{1,3}\.[0-9]{1,3}\.[0-9]{1,3}\.)|(([\w-]+\.)+))([a-zA-Z]{2,4}|[0-9]{1,3})(\]?)$"
        ' The local part allows word characters, dots and hyphens. The domain is either names
        ' ending in a 2–4 letter suffix or a bracketed numeric address.
        Dim Sw_Resultado As Boolean = System.Text.RegularExpressions.Regex.IsMatch(Cadena_a_Validar, validacionMail)

        Return Sw_Resultado

    End Function

    Public Function Valida_Url(ByVal Cadena_a_Validar As String) As Boolean

        '- Esta función se encarga de verificar si una cadena es o no una url válida
        '- (dirección WEB)
        '- Expresión Simple: http(s)?://([\w-]+\.)+[\w-]+(/[\w- ./?%&=]*)?
        '- Referencia: http://www.codeproject.com/aspnet/ValidationWithRegex.asp

        Dim validacionURL As String = "http(s)?://([\w-]+\.)+[\w-]+(/[\w- ./?%&=]*)?"
        ' The pattern has no anchors, so it matches when a URL appears anywhere inside the text.
        Dim Sw_Resultado As Boolean = System.Text.RegularExpressions.Regex.IsMatch(Cadena_a_Validar, validacionURL)

        Return Sw_Resultado

    End Function

    ''' <summary>
    ''' True means the text has only letters, digits and Spanish accented vowels or ñ. A space, a
    ''' symbol or an empty string gives False.
    ''' </summary>
    Public Function Valida_CaracteresEspeciales(ByVal Cadena_a_Validar As String) As Boolean

        '- Esta función se encarga de verificar si una cadena contiene o no caracteres especiales

        Dim Patron As String = "^[a-zA-Z0-9ñÑáéíóúÁÉÍÓÚ]+$"
        Dim Sw_Resultado As Boolean = System.Text.RegularExpressions.Regex.IsMatch(Cadena_a_Validar, Patron)

        Return Sw_Resultado

    End Function

    ''' <summary>
    ''' Accepts 3 or 4 letters, then 6 digits, then an optional block of exactly 3 characters of any
    ''' kind. Example: "ABC123456" and "ABCD123456XY1" pass, "ABC12345" fails. The 6 digits are not
    ''' checked as a real date.
    ''' </summary>
    Public Function Valida_RFC(ByVal Cadena_a_Validar As String) As Boolean
        '- Esta función se encarga de verificar si lo que entra en la cadena corresponde
        '- o no a un RFC válido..
        'RFC PARA EMPRESA
        'Iniciales XXX + fecha + Homo xxx
        'RFC PARA FISICA
        'XXXX + fecha(AA/MM/DD + Homo (XXX)
        '- CON ESTO PERMITIMOS LOS SIGUIENTES FORMATOS
        '- 3 Caracteres ó 4 Caracteres, 6 dígitos de fecha y homoclave opcional de 3
        '- Se utiliza la llamada regex.IsMatch

        '- Referencias: http://www.regular-expressions.info/examples.html

        Dim PatronDeRFC As String = "^[a-zA-Z]{3,4}(\d{6})((\D|\d){3})?$"
        Dim Sw_Resultado As Boolean = System.Text.RegularExpressions.Regex.IsMatch(Cadena_a_Validar, PatronDeRFC)

        Return Sw_Resultado

    End Function

    Public Function ValidaFecha(ByVal Dia As String, ByVal Mes As String, ByVal Anio As String) As Boolean

        '- Éste procedimiento se encarga de validar una fecha con los 3 parámetros...
        '- Entrada. 3 Parámetros...
        '- Salida. Fecha VALIDA = True

        'Declaración de Variables
        Dim Str_Fecha As String

        Try

            ' When any part is empty, no branch returns and the function ends with the default
            ' False.
            If Not (Dia = "" Or Mes = "" Or Anio = "") Then

                If IsNumeric(Dia) And IsNumeric(Mes) And IsNumeric(Anio) Then

                    Str_Fecha = Dia & "/" & Mes & "/" & Anio
                    ' Parts are joined as day/month/year and checked with IsDate under the current
                    ' culture, so the accepted order depends on the server's culture.
                    If IsDate(Str_Fecha) Then
                        'Fecha Válida...
                        Return True
                    Else
                        'Fecha Inválida...
                        Return False
                    End If
                Else
                    'Fecha Inválida...
                    Return False
                End If
            End If

        Catch ex As Exception
            'Fecha Inválida...
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Uses "--" as the end date, so only the format of sFecha is checked.
    ''' </summary>
    Public Function Valida_Fechas(ByVal sFecha As String) As String()

        '- Esta función se encarga de Validar la fecha o cualquier fecha
        '- entra un string y este procedimiento se encarga de validar:
        '- 1.- Validación del Formato de la primera fecha, si hay error, regresa la leyenda
        '- que indica que tiene error, el tipo y la descripción del error

        Return Validacion_De_Fechas(sFecha, "--", False)

    End Function

    Public Function Valida_Fechas(ByVal sFechaIni As String, ByVal sFechaFin As String, ByVal PermitirIgualdad As Boolean) As String()

        '- Esta función se encarga de Validar dos fechas... entran dos strings y este procedimiento se encarga de validar:
        '- a.- Validación del Formato de la primera fecha, si hay error, regresa la leyenda
        '- que indica que tiene error, el tipo y la descripción del error
        '- b.- Si no hay error en el formato de la primera, se valida la segunda
        '- c.- Si no hay error en el formato de la segunda, se valida si la primera
        '- fecha es menor o igual a la segunda (Punto de validación de fechas Ini y Fin)
        '- d.- Validación de si la fecha primera fecha es igual a la Segunda, siempre y cuando
        '- NO SEAN PERMITIDAS LAS FECHAS IGUALES

        Return Validacion_De_Fechas(sFechaIni, sFechaFin, PermitirIgualdad)

    End Function

    ''' <summary>
    ''' Returns a three-slot array: (0) holds the code and (1) the message. "1" means OK, "0" means
    ''' a bad first date, "-1" a bad second date, "-2" means first after second, and "-3" means
    ''' equal dates when equality is not allowed. A sFechaFin of "--" means there is only one date,
    ''' and every second-date check is skipped.
    ''' </summary>
    Private Function Validacion_De_Fechas(ByVal sFechaIni As String, ByVal sFechaFin As String, ByVal PermitirIgualdad As Boolean) As String()

        '- Esta función se encarga de Validar dos fechas... entran dos strings y este procedimiento se encarga de validar:
        '- a.- Validación del Formato de la primera fecha, si hay error, regresa la leyenda
        '- que indica que tiene error, el tipo y la descripción del error
        '- b.- Si no hay error en el formato de la primera, se valida la segunda
        '- c.- Si no hay error en el formato de la segunda, se valida si la primera
        '- fecha es menor o igual a la segunda (Punto de validación de fechas Ini y Fin)
        '- d.- Validación de si la fecha primera fecha es igual a la Segunda, siempre y cuando
        '- NO SEAN PERMITIDAS LAS FECHAS IGUALES

        Dim sFechaI As DateTime
        Dim sFechaF As DateTime
        Dim Arr_Respuesta(2) As String

        Try

            '- Validación de la fecha inicial
            If IsDate(sFechaIni) Then
                Arr_Respuesta(0) = "1" : Arr_Respuesta(1) = "OK"
            Else
                Arr_Respuesta(0) = "0"
                ' The "--" sentinel also selects the message, so a single-date call says "Formato
                ' de Fecha Incorrecta" without mentioning a first date.
                If sFechaFin = "--" Then
                    Arr_Respuesta(1) = "Formato de Fecha Incorrecta"

                Else
                    Arr_Respuesta(1) = "Formato de la Primera Fecha Incorrecta"

                End If
                Return Arr_Respuesta
            End If
            ' IsDate and Convert.ToDateTime both read the text with the current culture, so
            ' day/month order follows the server's culture settings.
            sFechaI = Convert.ToDateTime(sFechaIni)

        Catch ex As Exception
            Arr_Respuesta(0) = "0"
            Arr_Respuesta(1) = ex.Message
            Return Arr_Respuesta

        End Try

        'Validación de la fecha FINAL
        If sFechaFin <> "--" Then
            Try
                If IsDate(sFechaFin) Then
                    Arr_Respuesta(0) = "1" : Arr_Respuesta(1) = "OK"

                Else
                    Arr_Respuesta(0) = "-1"
                    Arr_Respuesta(1) = "Formato de la Segunda Fecha Incorrecta"
                    Return Arr_Respuesta

                End If
                sFechaF = Convert.ToDateTime(sFechaFin)

            Catch ex As Exception
                Arr_Respuesta(0) = "-1"
                Arr_Respuesta(1) = ex.Message
                Return Arr_Respuesta

            End Try
        End If

        'Validación de las Fechas Final e Inicial
        If sFechaFin <> "--" Then
            Try
                If sFechaI > sFechaF Then
                    Arr_Respuesta(0) = "-2"
                    Arr_Respuesta(1) = "Primera Fecha es mayor a la Segunda Fecha"
                    Return Arr_Respuesta

                Else
                    Arr_Respuesta(0) = "1" : Arr_Respuesta(1) = "OK"

                End If
            Catch ex As Exception
                Arr_Respuesta(0) = "-2"
                Arr_Respuesta(1) = ex.Message
                Return Arr_Respuesta

            End Try

            '- Hay que salvar la funcion, en caso de que SI se ocupe poder
            '- FechaIni = FechaFin...
            '- y si un programador se percató de utilizar el argumento
            '- LO cual reactiva la función completamente y se validan la fechas...
            If PermitirIgualdad = False Then
                If sFechaI = sFechaF Then
                    Arr_Respuesta(0) = "-3"
                    Arr_Respuesta(1) = "Fecha iguales "

                    Return Arr_Respuesta

                Else
                    Arr_Respuesta(0) = "1"
                    Arr_Respuesta(1) = "OK"

                End If
            End If

        End If

        Return Arr_Respuesta

    End Function


End Class
