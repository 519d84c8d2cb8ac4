Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Public Class PruebaFormularios
    <Fact>
    Public Sub ActivarDesactivarObjetosEnPaginaCambiaLosCamposDelFormularioYSusPaneles()
        Dim pagina As New Page
        Dim formulario As New HtmlForm
        Dim texto As New TextBox, lista As New DropDownList, casilla As New CheckBox, boton As New Button
        Dim panel As New Panel, textoEnPanel As New TextBox, panelInterno As New Panel, textoHondo As New TextBox
        ' The literal makes the form the page's second child, so the form must be found among the
        ' controls rather than taken as the first one.
        pagina.Controls.Add(New LiteralControl("<html>"))
        pagina.Controls.Add(formulario)
        formulario.Controls.Add(texto)
        formulario.Controls.Add(lista)
        formulario.Controls.Add(casilla)
        formulario.Controls.Add(boton)
        formulario.Controls.Add(panel)
        panel.Controls.Add(textoEnPanel)
        panel.Controls.Add(panelInterno)
        panelInterno.Controls.Add(textoHondo)

        Dim objFormularios As New Formularios
        objFormularios.ActivarDesactivarObjetosEnPagina(pagina, False)
        Assert.False(texto.Enabled)
        Assert.False(lista.Enabled)
        Assert.False(casilla.Enabled)
        Assert.False(textoEnPanel.Enabled)
        ' The button and textoHondo, inside a panel within a panel, keep Enabled: the expected
        ' reach is text boxes, lists and check boxes in the form and in a panel directly under it.
        Assert.True(boton.Enabled)
        Assert.True(textoHondo.Enabled)

        ' True turns the same controls back on.
        objFormularios.ActivarDesactivarObjetosEnPagina(pagina, True)
        Assert.True(texto.Enabled)
        Assert.True(textoEnPanel.Enabled)
    End Sub
End Class
