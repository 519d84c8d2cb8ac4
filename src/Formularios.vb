' Enables or disables the text boxes, drop-down lists and check boxes of a page in one call, by
' walking the children of the page's control at index 1 and, one level down, the children of any
' Panel among them.
Imports System.Web.UI.WebControls

Public Class Formularios
    Public Sub ActivarDesactivarObjetosEnPagina(ByVal p_Pagina As System.Web.UI.Page, ByVal bl_Activar As Boolean)
        Dim obj_Campo As WebControl
        Dim str_ObjetoEnPagina As String
        Dim int_Variable As Integer

        ' Matching is on the exact runtime type name, so controls of derived or other input types,
        ' and anything nested deeper than one Panel, are left unchanged.
        For int_Variable = 0 To p_Pagina.Controls.Item(1).Controls.Count - 1
            str_ObjetoEnPagina = p_Pagina.Controls.Item(1).Controls.Item(int_Variable).GetType.Name
            Select Case str_ObjetoEnPagina
                Case "TextBox", "DropDownList", "CheckBox"
                    obj_Campo = p_Pagina.Controls.Item(1).Controls.Item(int_Variable)
                    obj_Campo.Enabled = bl_Activar
                Case "Panel"
                    Dim int_Panel As Integer
                    For int_Panel = 0 To p_Pagina.Controls.Item(1).Controls.Item(int_Variable).Controls.Count - 1
                        str_ObjetoEnPagina = p_Pagina.Controls.Item(1).Controls.Item(int_Variable).Controls.Item(int_Panel).GetType.Name
                        Select Case str_ObjetoEnPagina
                            Case "TextBox", "DropDownList", "CheckBox"
                                obj_Campo = p_Pagina.Controls.Item(1).Controls.Item(int_Variable).Controls.Item(int_Panel)
                                obj_Campo.Enabled = bl_Activar
                        End Select
                    Next
            End Select
        Next

    End Sub


End Class
