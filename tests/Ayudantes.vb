Imports System.Web.UI
Imports System.Web.UI.WebControls

' Data and grids as a page would hand them to the library.
Friend Module Ayudantes
    ''' <summary>Ciudades(Ciudad) is table 0 and Clientes(Id, Nombre, Edad, Alta, Seleccionado) table 1.</summary>
    Friend Function CreaClientes() As DataSet
        ' Ciudades is added first, so the clients table lands at index 1.
        Dim ds As New DataSet
        Dim dt_Ciudades As DataTable = ds.Tables.Add("Ciudades")
        dt_Ciudades.Columns.Add("Ciudad", GetType(String))
        dt_Ciudades.Rows.Add("Puebla")
        Dim dt As DataTable = ds.Tables.Add("Clientes")
        ' Id is a string column, so its values compare as text and not as numbers.
        dt.Columns.Add("Id", GetType(String))
        dt.Columns.Add("Nombre", GetType(String))
        dt.Columns.Add("Edad", GetType(Integer))
        dt.Columns.Add("Alta", GetType(DateTime))
        dt.Columns.Add("Seleccionado", GetType(Boolean))
        ' Two rows share Edad 30, and every row starts with Seleccionado False.
        dt.Rows.Add("1", "Ana", 30, New DateTime(2020, 1, 15), False)
        dt.Rows.Add("2", "Beto", 25, New DateTime(2021, 6, 1), False)
        dt.Rows.Add("3", "Carla", 30, New DateTime(2022, 3, 9), False)
        Return ds
    End Function

    Friend Function Nombres(ByVal dt As DataTable) As String
        ' Joins the Nombre values in row order with commas, so a whole table's order can be
        ' checked in one string; CStr throws on a DBNull name.
        Return String.Join(",", dt.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Nombre"))))
    End Function

    ''' <summary>A grid bound to the clients: column 0 shows Id, column 1 holds a literal and then a CheckBox (or RadioButton).</summary>
    Friend Function CreaGrid(ByVal ds As DataSet, ByVal bl_Radio As Boolean) As GridView
        ' Columns are declared by hand, which fixes their indexes: 0 is Id and 1 is the template.
        Dim grid As New GridView With {.AutoGenerateColumns = False}
        grid.Columns.Add(New BoundField With {.DataField = "Id", .HeaderText = "Id"})
        grid.Columns.Add(New TemplateField With {.ItemTemplate = New PlantillaSeleccion(bl_Radio)})
        grid.DataSource = ds.Tables("Clientes")
        ' DataBind creates one row per client and runs the template for each, so Rows is already
        ' filled when the grid is returned.
        grid.DataBind()
        Return grid
    End Function

    Friend Function Casilla(ByVal grid As GridView, ByVal iFila As Integer) As CheckBox
        ' RadioButton derives from CheckBox, so this one cast serves grids built either way.
        Return CType(grid.Rows(iFila).Cells(1).Controls(1), CheckBox)
    End Function

    Private Class PlantillaSeleccion
        Implements ITemplate
        Private ReadOnly bl_Radio As Boolean

        Public Sub New(ByVal bl_Radio As Boolean)
            Me.bl_Radio = bl_Radio
        End Sub

        Public Sub InstantiateIn(ByVal container As Control) Implements ITemplate.InstantiateIn
            ' The literal takes control slot 0, which is why the selector is looked up at index 1.
            container.Controls.Add(New LiteralControl(" "))
            container.Controls.Add(If(bl_Radio, New RadioButton(), New CheckBox()))
        End Sub
    End Class
End Module
