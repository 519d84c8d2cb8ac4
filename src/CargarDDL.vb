Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Web.UI.WebControls

''' <summary>
''' Fills ASP.NET DropDownList controls with search columns, minutes, hours, days, months and years.
''' Each fill method clears the control's items first, so a call replaces any earlier content, and
''' the Function forms return the same control they were given. Where a method takes
''' sIngresarMensaje and sTexto, the extra prompt item is added after the generated entries with the
''' value "0", so it ends up last rather than first.
''' </summary>
Public Class CargarDDL
#Region "Carga DropDownList de las Columnas del Archivo que Permiten Buscar"
    ''' <summary>
    ''' Builds a search-field picker from a GridView's column definitions, so the picker follows
    ''' column order and reordering grid columns reorders it.
    ''' </summary>
    Public Sub LlenarDDLParaBuscar( _
            ByVal ddl_General As System.Web.UI.WebControls.DropDownList, _
            ByVal Dg_General As System.Web.UI.WebControls.GridView)
        Dim i As Integer
        Dim sTodos As String = ""

        sTodos = "--Todos--"
        ddl_General.Items.Clear()
        ' The catch-all entry always sits at index 0 with identical text and value, so a caller
        ' can recognise it by value.
        ddl_General.Items.Add(New ListItem(sTodos, sTodos))
        For i = 0 To Dg_General.Columns.Count - 1
            ' A column qualifies only if it is visible, has header text and has a sort expression,
            ' so a shown column without a SortExpression is left out.
            If Dg_General.Columns(i).Visible Then
                If Dg_General.Columns(i).HeaderText <> "" Then
                    If Dg_General.Columns(i).SortExpression <> "" Then
                        ' The header is the display text, but the value is the SortExpression, and
                        ' that is what the caller receives as the chosen field.
                        ddl_General.Items.Add(New ListItem(Dg_General.Columns(i).HeaderText, Dg_General.Columns(i).SortExpression))
                    End If
                End If
            End If
        Next
    End Sub
#End Region

#Region "Carga DropDownList con los Minutos - Función"
    ''' <summary>
    ''' Lists minutes and returns the filled control; bMostrarTitulo changes only the labels.
    ''' </summary>
    Public Function LlenarDDL_Minuto( _
            ByVal ElementoLLenar As System.Web.UI.WebControls.DropDownList, _
            ByVal sIngresarMensaje As Boolean, _
            ByVal bMostrarTitulo As Boolean, _
            ByVal sTexto As String) As DropDownList
        Dim iCont As Integer = 1
        Dim sDatoMostrar As String
        Dim sMensaje As String = ""

        ElementoLLenar.Items.Clear()
        ' Counts 1 through 60 inclusive, so the list holds 60 entries from "01" to "60" and has no
        ' "00".
        Do While iCont <= 60
            If Not bMostrarTitulo Then
                sMensaje = FormateaConceroInicial(iCont.ToString)
            Else
                sMensaje = FormateaConceroInicial(iCont.ToString) & " Minutos"
            End If
            ' Text and value are the same string, so with titles on, the value also carries the
            ' suffix, e.g. "05 Minutos" rather than "05".
            sDatoMostrar = sMensaje
            ElementoLLenar.Items.Add(New ListItem(sDatoMostrar, sDatoMostrar))
            iCont += 1
        Loop
        If sIngresarMensaje Then
            ElementoLLenar.Items.Add(New ListItem(sTexto, "0"))
        End If
        LlenarDDL_Minuto = ElementoLLenar
    End Function
#End Region

#Region "Carga DropDownList con las Horas - Función"
    ''' <summary>
    ''' Shorter overload that keeps the half-hour entries whenever half-hour mode is on, because it
    ''' forwards False for bMostrar00Minutos.
    ''' </summary>
    Public Function LlenarDDL_Horas( _
            ByVal ElementoLLenar As System.Web.UI.WebControls.DropDownList, _
            ByVal bHoraMilitar As Boolean, _
            ByVal bMostra30Minutos As Boolean, _
            ByVal bMostrarTitulo As Boolean, _
            ByVal sIngresarMensaje As Boolean, _
            ByVal sTexto As String) As DropDownList
        LlenarDDL_Horas = Llenar_Horas(ElementoLLenar, bHoraMilitar, bMostra30Minutos, False, bMostrarTitulo, sIngresarMensaje, sTexto)
    End Function

    ''' <summary>
    ''' Overload that can list only whole hours written with minutes, e.g. "14:00" with the value
    ''' "1400".
    ''' </summary>
    Public Function LlenarDDL_Horas( _
            ByVal ElementoLLenar As System.Web.UI.WebControls.DropDownList, _
            ByVal bHoraMilitar As Boolean, _
            ByVal bMostra30Minutos As Boolean, _
            ByVal bMostrar00Minutos As Boolean, _
            ByVal bMostrarTitulo As Boolean, _
            ByVal sIngresarMensaje As Boolean, _
            ByVal sTexto As String) As DropDownList
        ' The ":00" text and the "HH00" value come only from half-hour mode, and bMostrar00Minutos
        ' only drops the ":30" rows there. Forcing half-hour mode on is therefore what makes the
        ' whole-hour list work; without it the call would give bare "14" entries.
        If bMostrar00Minutos Then
            bMostra30Minutos = True
        End If
        LlenarDDL_Horas = Llenar_Horas(ElementoLLenar, bHoraMilitar, bMostra30Minutos, bMostrar00Minutos, bMostrarTitulo, sIngresarMensaje, sTexto)
    End Function

    ''' <summary>
    ''' Builds entries for iCont 0 to 23. In half-hour mode each hour yields a full-hour item
    ''' followed by a ":30" item, so the items stay in time order. The display follows the chosen
    ''' clock, but every value is the 24-hour number: two digits, or four with minutes.
    ''' </summary>
    Public Function Llenar_Horas( _
            ByVal ElementoLLenar As System.Web.UI.WebControls.DropDownList, _
            ByVal bHoraMilitar As Boolean, _
            ByVal bMostra30Minutos As Boolean, _
            ByVal bMostrar00Minutos As Boolean, _
            ByVal bMostrarTitulo As Boolean, _
            ByVal sIngresarMensaje As Boolean, _
            ByVal sTexto As String) As DropDownList
        ' Hour 00 is left out only of the 12-hour list without AM/PM, which runs 01 to 12.
        Dim iCont As Integer = IIf(bHoraMilitar Or bMostrarTitulo, 0, 1)
        Dim sDato As String
        Dim sDatoMostrar As String
        Dim sMensaje As String = ""
        Dim s30Minutos As String = ""

        ElementoLLenar.Items.Clear()
        Do While iCont <= 23
            If bMostra30Minutos Then
                s30Minutos = ":00"
            Else
                s30Minutos = ""
            End If
            If bHoraMilitar Then
                If bMostrarTitulo Then
                    sMensaje = " Horas"
                Else
                    sMensaje = ""
                End If
                sDatoMostrar = FormateaConceroInicial(CType(iCont, String))
            Else
                ' Twelve-hour labels with titles: 0 shows as "12 AM", 12 as "12 PM", and 13 to 23
                ' have 12 taken off, so iCont 15 gives "03:00 PM" with the value "1500". Without
                ' titles, hour 12 goes to the AM branch and shows as plain "12".
                If iCont > 12 Or (iCont = 12 And bMostrarTitulo) Then
                    If bMostrarTitulo Then
                        sMensaje = " PM"
                        sDatoMostrar = FormateaConceroInicial(CType(IIf(iCont = 12, 12, iCont - 12), String))
                    Else
                        sMensaje = ""
                        ' "X" marks an hour that gets no entry. In a 12-hour list without titles,
                        ' hours 13 to 23 would repeat 1 to 11, so they are dropped and 01 to 12
                        ' appear once each.
                        sDatoMostrar = "X"
                    End If
                Else
                    If bMostrarTitulo Then
                        sMensaje = " AM"
                    Else
                        sMensaje = ""
                    End If
                    sDatoMostrar = FormateaConceroInicial(CType(IIf(iCont = 0, 12, iCont), String))
                End If
            End If
            If bMostra30Minutos Then
                ' The value is built from iCont, not from the displayed hour, so "03:00 PM" and
                ' "15:00" both submit "1500".
                sDato = FormateaConceroInicial(CType(iCont, String)) & "00"
            Else
                sDato = FormateaConceroInicial(CType(iCont, String))
            End If
            If sDatoMostrar <> "X" Then
                ElementoLLenar.Items.Add(New ListItem(sDatoMostrar & s30Minutos & sMensaje, sDato))
            End If

            If bMostra30Minutos Then
                s30Minutos = ":30"
            Else
                s30Minutos = ""
            End If
            ' The second pass applies the same labelling rules to the same hour to add the ":30"
            ' entry, whose value is "HH30".
            If bMostra30Minutos Then
                If bHoraMilitar Then
                    If bMostrarTitulo Then
                        sMensaje = " Horas"
                    Else
                        sMensaje = ""
                    End If
                    sDatoMostrar = FormateaConceroInicial(CType(iCont, String))
                Else
                    If iCont > 12 Or (iCont = 12 And bMostrarTitulo) Then
                        If bMostrarTitulo Then
                            sMensaje = " PM"
                            sDatoMostrar = FormateaConceroInicial(CType(IIf(iCont = 12, 12, iCont - 12), String))
                        Else
                            sMensaje = ""
                            sDatoMostrar = "X"
                        End If
                    Else
                        If bMostrarTitulo Then
                            sMensaje = " AM"
                        Else
                            sMensaje = ""
                        End If
                        sDatoMostrar = FormateaConceroInicial(CType(IIf(iCont = 0, 12, iCont), String))
                    End If
                End If
                sDato = FormateaConceroInicial(CType(iCont, String)) & "30"
                If sDatoMostrar <> "X" Then
                    ' bMostrar00Minutos suppresses only this ":30" item; the full-hour item for
                    ' the same hour has already been added.
                    If Not bMostrar00Minutos Then
                        ElementoLLenar.Items.Add(New ListItem(sDatoMostrar & s30Minutos & sMensaje, sDato))
                    End If
                End If

            End If
            iCont += 1
        Loop
        If sIngresarMensaje Then
            ElementoLLenar.Items.Add(New ListItem(sTexto, "0"))
        End If
        Llenar_Horas = ElementoLLenar
    End Function
#End Region

#Region "Carga DropDownList con los Días del Mes Actual"
    ''' <summary>
    ''' Lists the days of one month. With ApartirDiaActual it runs from today to the end of the
    ''' current month and ignores dMes and dAnio; otherwise it covers the whole month given by dMes
    ''' and dAnio.
    ''' </summary>
    Public Function LlenarDDL_Dia_Actual( _
    ByVal ElementoLLenar As System.Web.UI.WebControls.DropDownList, _
    ByVal ApartirDiaActual As Boolean, _
    ByVal dMes As Integer, _
    ByVal dAnio As Integer, _
    ByVal sIngresarMensaje As Boolean, _
    ByVal sTexto As String) As DropDownList
        Dim dDiaFinal As Date
        Dim dPrimerDia As Integer
        Dim dMaximoDía As Integer
        Dim sDato As String

        If ApartirDiaActual Then
            ' Day 0 of the following month is the last day of the wanted month, so DateSerial
            ' gives the month's length. February of a leap year gives 29, and dMes 12 rolls month
            ' 13 into January of the next year, then back to the 31st.
            dDiaFinal = DateSerial(Now.Year, Now.Month + 1, 0)
        Else
            dDiaFinal = DateSerial(dAnio, dMes + 1, 0)
        End If
        dMaximoDía = DateAndTime.Day(dDiaFinal)
        If ApartirDiaActual Then
            ' Starts at today's day number; on the 20th of a 30-day month the list runs from 20 to
            ' 30, which is 11 items.
            dPrimerDia = Now.Day()
        Else
            dPrimerDia = 1
        End If
        ElementoLLenar.Items.Clear()
        While dPrimerDia <= dMaximoDía
            sDato = FormateaConceroInicial(dPrimerDia.ToString)
            ElementoLLenar.Items.Add(New ListItem(sDato, sDato))
            dPrimerDia += 1
        End While
        If sIngresarMensaje Then
            ElementoLLenar.Items.Add(New ListItem(sTexto, "0"))
        End If

        LlenarDDL_Dia_Actual = ElementoLLenar
    End Function
#End Region

#Region "Carga DropDownList con los Días del Mes"
    ''' <summary>
    ''' Always lists 01 to 31 whatever the month or year, so nothing here checks that the chosen day
    ''' exists in a particular month.
    ''' </summary>
    Public Function LlenarDDL_Dia( _
    ByVal ElementoLLenar As System.Web.UI.WebControls.DropDownList, _
    ByVal sIngresarMensaje As Boolean, _
    ByVal sTexto As String) As DropDownList
        Dim iCont As Integer = 1
        Dim sDato As String

        ElementoLLenar.Items.Clear()
        Do While iCont <= 31
            sDato = FormateaConceroInicial(iCont.ToString)
            ElementoLLenar.Items.Add(New ListItem(sDato, sDato))
            iCont += 1
        Loop
        If sIngresarMensaje Then
            ElementoLLenar.Items.Add(New ListItem(sTexto, "0"))
        End If

        LlenarDDL_Dia = ElementoLLenar
    End Function
#End Region

#Region "Carga DropDownList con los Meses"
    ''' <summary>
    ''' Month list whose value is always the two-digit month number "01" to "12"; iTipoFormatoMes
    ''' changes only the text.
    ''' </summary>
    Public Function LlenarDDL_Mes( _
            ByVal ElementoLLenar As System.Web.UI.WebControls.DropDownList, _
            ByVal iTipoFormatoMes As Integer, _
            ByVal sIngresarMensaje As Boolean, _
            ByVal sTexto As String) As DropDownList
        Dim iCont As Integer = 1
        Dim sDatoValor As String
        Dim sDatoMostrar As String

        ElementoLLenar.Items.Clear()
        Do While iCont <= 12
            sDatoMostrar = ExtraeDescripcionMes(iCont, iTipoFormatoMes)
            sDatoValor = FormateaConceroInicial(iCont.ToString)
            ElementoLLenar.Items.Add(New ListItem(sDatoMostrar, sDatoValor))
            iCont += 1
        Loop
        If sIngresarMensaje Then
            ElementoLLenar.Items.Add(New ListItem(sTexto, "0"))
        End If

        LlenarDDL_Mes = ElementoLLenar
    End Function
    ''' <summary>
    ''' Maps a month number to its Spanish name and then to the requested display form.
    ''' </summary>
    Private Function ExtraeDescripcionMes(ByVal iMes As Integer, ByVal iTipo As Integer) As String
        Dim sMesNombreCompleto As String
        Dim sRespuesta As String

        Select Case iMes
            Case 1 : sMesNombreCompleto = "Enero"
            Case 2 : sMesNombreCompleto = "Febrero"
            Case 3 : sMesNombreCompleto = "Marzo"
            Case 4 : sMesNombreCompleto = "Abril"
            Case 5 : sMesNombreCompleto = "Mayo"
            Case 6 : sMesNombreCompleto = "Junio"
            Case 7 : sMesNombreCompleto = "Julio"
            Case 8 : sMesNombreCompleto = "Agosto"
            Case 9 : sMesNombreCompleto = "Septiembre"
            Case 10 : sMesNombreCompleto = "Octubre"
            Case 11 : sMesNombreCompleto = "Noviembre"
            Case 12 : sMesNombreCompleto = "Diciembre"
        End Select
        ' Display forms for March: type 1 gives "03", 2 gives "Mar", 3 gives "MAR", 4 gives
        ' "Marzo" and 5 gives "MARZO". Any other type leaves sRespuesta unassigned, so Nothing is
        ' returned.
        Select Case iTipo
            Case 1 : sRespuesta = FormateaConceroInicial(iMes.ToString)
            Case 2 : sRespuesta = Mid(sMesNombreCompleto, 1, 3)
            Case 3 : sRespuesta = Mid(sMesNombreCompleto, 1, 3).ToUpper
            Case 4 : sRespuesta = sMesNombreCompleto
            Case 5 : sRespuesta = sMesNombreCompleto.ToUpper
        End Select
        ExtraeDescripcionMes = sRespuesta
    End Function
#End Region

#Region "Carga DropDownList con los Años"
    ''' <summary>
    ''' Lists years from iAnioInicial up to the current year plus iNumeroAniosPartiendoDelActual,
    ''' inclusive.
    ''' </summary>
    Public Function LlenarDDL_Anio( _
            ByVal ElementoLLenar As System.Web.UI.WebControls.DropDownList, _
            ByVal iAnioInicial As Integer, _
            ByVal iNumeroAniosPartiendoDelActual As Integer, _
            ByVal sIngresarMensaje As Boolean, _
            ByVal sTexto As String) As DropDownList

        Dim sDato As String
        Dim iAnioActual As Integer
        Dim iAnioFinal As Integer

        ' The current year is taken from Now formatted as four digits and converted with Val.
        iAnioActual = Val(System.DateTime.Now.ToString("yyyy"))
        iAnioFinal = iAnioActual + iNumeroAniosPartiendoDelActual
        ElementoLLenar.Items.Clear()
        ' A start year later than the current year yields a single explanatory item with the value
        ' "0" and returns early, so no prompt item is added in that case.
        If iAnioInicial > iAnioActual Then
            ElementoLLenar.Items.Add(New ListItem("Año Inicial supera la Fecha actual", "0"))
            Return ElementoLLenar
        End If
        ' The count is iAnioFinal - iAnioInicial + 1, so starting two years back with one year
        ' ahead gives 4 entries. If the final year falls below the start, the list is empty apart
        ' from the optional prompt.
        Do While iAnioInicial <= iAnioFinal
            sDato = iAnioInicial.ToString
            ElementoLLenar.Items.Add(New ListItem(sDato, sDato))
            iAnioInicial += 1
        Loop
        If sIngresarMensaje Then
            ElementoLLenar.Items.Add(New ListItem(sTexto, "0"))
        End If

        LlenarDDL_Anio = ElementoLLenar
    End Function
#End Region

#Region "Formateador del Dato para que al ser menos de 10 lleve el cero inicial"
    ''' <summary>
    ''' Pads only one-character strings: "7" becomes "07", while "12", "" and "-5" come back
    ''' unchanged.
    ''' </summary>
    Private Function FormateaConceroInicial(ByVal sDato As String) As String
        If sDato.Length = 1 Then
            FormateaConceroInicial = "0" & sDato
        Else
            FormateaConceroInicial = sDato
        End If
    End Function
#End Region
End Class
