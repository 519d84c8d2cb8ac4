''' <summary>
''' Filters one table of a DataSet by a chosen column and a typed search value. Both functions find
''' the table by position or name and check through Validaciones that it has data. They then turn
''' the value into a DataView RowFilter expression whose form depends on the column's data type.
''' BuscarInformacion binds the filtered view to a GridView and returns an empty string or a
''' message. BuscarInformacionDataSet copies the visible rows into a new table that replaces the
''' DataSet's tables.
''' </summary>
Public Class FuncionesConObjetos
    Public Function BuscarInformacion(ByVal ds_General As DataSet, _
                                     ByVal str_Tabla As String, _
                                     ByVal dg_General As System.Web.UI.WebControls.GridView, _
                                     ByVal str_ValorBuscar As String, _
                                     ByVal str_CampoBuscar As String) As String

        Dim Filtros() As String
        Dim str_Tipo As String

        Dim valida As New Validaciones
        Dim Tabla As DataView
        Dim obj_Tabla As Object

        ' Numeric text selects the table by position and other text by name, so "0" picks the
        ' first table.
        If IsNumeric(str_Tabla) = True Then
            obj_Tabla = CInt(str_Tabla)
        Else
            obj_Tabla = str_Tabla
        End If
        If valida.ExisteInfoEnDATASET(ds_General, obj_Tabla) = True Then
            Tabla = ds_General.Tables(obj_Tabla).DefaultView
            Select Case str_CampoBuscar
                Case "--Todos--"
                    str_ValorBuscar = ""
                Case Else
                    ' The search field must name a column of the table, and its type name chooses
                    ' the filter form below.
                    str_Tipo = ds_General.Tables(obj_Tabla).Columns(str_CampoBuscar).DataType.Name

                    ' Column types not listed here are compared with the value as quoted text,
                    ' which the filter converts to the column's type.
                    Select Case str_Tipo
                        Case "Decimal", "Int32", "Int16", "Int64", "Double"
                            ' A non-numeric value returns the message before RowFilter is touched,
                            ' so the grid keeps its previous rows.
                            If IsNumeric(str_ValorBuscar) = False Then
                                Return "Debe Ingresar un valor númerico"
                            Else
                                ' Separators and "$" are removed from the part before the first
                                ' dot, and the decimals are put back after it. For example,
                                ' "$1,234.56" becomes "$1,234", then "1234", giving
                                ' "Campo = 1234.56".
                                Filtros = str_ValorBuscar.Split(".")
                                If Filtros.Length > 0 Then
                                    str_ValorBuscar = Filtros(0)
                                End If
                                str_ValorBuscar = str_ValorBuscar.Replace(",", "")
                                str_ValorBuscar = str_ValorBuscar.Replace(".", "")
                                str_ValorBuscar = str_ValorBuscar.Replace("$", "")
                                If Filtros.Length > 1 Then
                                    str_ValorBuscar = str_ValorBuscar & "." & Filtros(1)
                                End If

                                str_ValorBuscar = str_CampoBuscar & " = " & str_ValorBuscar
                            End If
                        Case "String"
                            ' Text columns use a contains match with "*" wildcards, and single
                            ' quotes are doubled. For example, ab'c becomes "Campo like
                            ' '*ab''c*'".
                            str_ValorBuscar = str_CampoBuscar & " like '*" & Replace(str_ValorBuscar, "'", "''") & "*'"
                        Case "DateTime"
                            If IsDate(str_ValorBuscar) = False Then
                                Return "Debe Ingresar una Fecha Valida"
                            Else
                                ' The accepted date text is compared for equality, so rows whose
                                ' value also carries a time of day differ from a date given
                                ' without one.
                                str_ValorBuscar = str_CampoBuscar & " = '" & str_ValorBuscar & "'"
                            End If
                        Case Else
                            str_ValorBuscar = str_CampoBuscar & " = '" & Replace(str_ValorBuscar, "'", "''") & "'"
                    End Select
            End Select

            ' The filter is set on the table's DefaultView, so it stays in effect for any later
            ' use of that view.
            Tabla.RowFilter = str_ValorBuscar
            ' Going back to the first page avoids pointing at a page beyond the end of a smaller
            ' result.
            dg_General.PageIndex = 0
            dg_General.DataSource = Tabla
            dg_General.DataBind()
            Return ""
        Else
            Return "No hay Datos"
        End If
    End Function
    ''' <summary>
    ''' No return type is declared, so the result is an Object. It is the DataSet on success and a
    ''' message string on failure, so callers must check which one they got.
    ''' </summary>
    Public Function BuscarInformacionDataSet(ByVal ds_General As DataSet, _
                                     ByVal str_Tabla As String, _
                                     ByVal str_ValorBuscar As String, _
                                     ByVal str_CampoBuscar As String)

        Dim Filtros() As String
        Dim str_Tipo As String

        Dim valida As New Validaciones
        Dim Tabla As DataView
        Dim obj_Tabla As Object
        Dim drvt As DataRowView
        Dim dtr_Temp As DataTable

        If IsNumeric(str_Tabla) = True Then
            obj_Tabla = CInt(str_Tabla)
        Else
            obj_Tabla = str_Tabla
        End If
        If valida.ExisteInfoEnDATASET(ds_General, obj_Tabla) = True Then
            ' Clone copies only the schema, so the new table starts empty with the same columns as
            ' the source.
            dtr_Temp = ds_General.Tables(obj_Tabla).Clone
            Tabla = ds_General.Tables(obj_Tabla).DefaultView
            Select Case str_CampoBuscar
                Case "--Todos--"
                    str_ValorBuscar = ""

                Case Else
                    str_Tipo = ds_General.Tables(obj_Tabla).Columns(str_CampoBuscar).DataType.Name

                    Select Case str_Tipo
                        Case "Decimal", "Int32", "Int16", "Int64", "Double"
                            If IsNumeric(str_ValorBuscar) = False Then
                                Return "Debe Ingresar un valor númerico"
                            Else
                                Filtros = str_ValorBuscar.Split(".")
                                If Filtros.Length > 0 Then
                                    str_ValorBuscar = Filtros(0)
                                End If
                                str_ValorBuscar = str_ValorBuscar.Replace(",", "")
                                str_ValorBuscar = str_ValorBuscar.Replace(".", "")
                                str_ValorBuscar = str_ValorBuscar.Replace("$", "")
                                If Filtros.Length > 1 Then
                                    str_ValorBuscar = str_ValorBuscar & "." & Filtros(1)
                                End If

                                str_ValorBuscar = str_CampoBuscar & " = " & str_ValorBuscar
                            End If
                        Case "String"
                            str_ValorBuscar = str_CampoBuscar & " like '*" & Replace(str_ValorBuscar, "'", "''") & "*'"
                        Case "DateTime"
                            If IsDate(str_ValorBuscar) = False Then
                                Return "Debe Ingresar una Fecha Valida"
                            Else
                                str_ValorBuscar = str_CampoBuscar & " = '" & str_ValorBuscar & "'"
                            End If
                        Case Else
                            str_ValorBuscar = str_CampoBuscar & " = '" & Replace(str_ValorBuscar, "'", "''") & "'"

                    End Select
            End Select

            Tabla.RowFilter = str_ValorBuscar

            ' Each row visible through the filtered view is copied into the empty clone.
            For Each drvt In Tabla
                dtr_Temp.ImportRow(drvt.Row)
            Next
            ' The DataSet passed in is changed in place. All of its tables are removed and only
            ' the filtered copy is left, so the caller's own reference sees the change.
            ds_General.Tables.Clear()
            ds_General.Tables.Add(dtr_Temp)
            Return ds_General

        Else
            Return "No hay Datos"
        End If
    End Function


End Class
