Imports Xunit

''' <summary>Buscar, elegir, editar, crear y duplicar por el formulario del registro</summary>
Public Class FormularioTests

    Private Shared Function Campo(ByVal tabla As String, ByVal control As String) As String
        ' Builds a field's full form name: the form control takes the table's name inside
        ' cph_general.
        Return "ctl00$cph_general$" & tabla & "$" & control
    End Function

    <Fact>
    Public Sub BuscarUnaCoincidenciaLaEligeYSinCoincidenciasDejaLaGrillaVacia()
        Dim l_nav As New Navegador("forms/rep/rep_categoria.aspx")
        ' Only "Tesorería" contains "tesor", so the single match is loaded into the form and
        ' Delete becomes available.
        l_nav.Clic(Navegador.Botones & "imbBuscar", Campo("rep_categoria", "txt_nombre"), "tesor")
        Assert.Contains("1 registros", l_nav.Texto)
        Assert.Equal("Tesorería", l_nav.Valor("txt_nombre"))
        Assert.True(l_nav.Habilitado("imbEliminar"))
        'con un registro elegido, Buscar limpia el formulario; otro Buscar busca
        l_nav.Clic(Navegador.Botones & "imbBuscar")
        Assert.Equal("", l_nav.Valor("txt_nombre"))
        ' The apostrophe in the value must not break the search; no row matches.
        l_nav.Clic(Navegador.Botones & "imbBuscar", Campo("rep_categoria", "txt_codigo"), "zz'z")
        Assert.Contains("0 registros", l_nav.Texto)
    End Sub

    <Fact>
    Public Sub ElegirMuestraElRegistroYUnoPorDefectoNoSeElimina()
        Dim l_nav As New Navegador("forms/rep/rep_reporte.aspx")
        ' Choosing a row fills the form, the information label and the Archivos link.
        l_nav.Seleccionar("Existencias")
        Assert.Equal("REP03", l_nav.Valor("txt_codigo"))
        Assert.Contains("Reporte: </span><br/><span class=""lbl_textoInformacion"">Existencias</span>", l_nav.Texto)
        Assert.True(l_nav.Habilitado("imbEliminar"))
        Assert.Contains(">Archivos</a>", l_nav.Texto)
        ' This record is one that cannot be deleted, so Delete stays disabled even while it is
        ' selected.
        l_nav.Seleccionar("Ventas por cliente")
        Assert.False(l_nav.Habilitado("imbEliminar"))
    End Sub

    <Fact>
    Public Sub EditarGuardaYVuelveConElRegistroElegido()
        Dim l_nav As New Navegador("forms/rep/rep_opcionReporte.aspx")
        l_nav.Seleccionar("Agrupar por mes")
        ' After saving, the grid shows the edited row still selected with its new name.
        l_nav.Enviar(Campo("rep_opcionReporte", "txt_nombre"), "Agrupar por semana", Campo("rep_opcionReporte", "btn_guardar"), "Guardar")
        Assert.Contains("<tr class=""grv_seleccionado"">", l_nav.Html)
        ' The first cell of the selected row holds the select link; the name follows it.
        Assert.Matches("grv_seleccionado"">\s*<td>.*</td><td>Agrupar por semana</td>", l_nav.Texto)
        Assert.DoesNotContain("Agrupar por mes", l_nav.Texto)
    End Sub

    <Fact>
    Public Sub NuevoInsertaElRegistroEnLaEmpresaActual()
        Dim l_nav As New Navegador("forms/rep/rep_categoria.aspx")
        l_nav.Seleccionar("Cartera")
        ' Nuevo clears the form even though a record was selected.
        l_nav.Clic(Navegador.Botones & "imbNuevo")
        Assert.Equal("", l_nav.Valor("txt_nombre"))
        l_nav.Enviar(Campo("rep_categoria", "txt_nombre"), "Proyectos", Campo("rep_categoria", "txt_codigo"), "CAT05B",
                     Campo("rep_categoria", "btn_guardar"), "Guardar")
        ' The inserted row comes back selected in the grid and loaded in the form.
        Assert.Matches("grv_seleccionado"">\s*<td>.*</td><td>Proyectos</td><td>CAT05B</td>", l_nav.Texto)
        Assert.Equal("Proyectos", l_nav.Valor("txt_nombre"))
        'la otra empresa no lo ve
        l_nav = New Navegador("forms/rep/rep_categoria.aspx", "3")
        Assert.DoesNotContain("Proyectos", l_nav.Texto)
    End Sub

    <Fact>
    Public Sub DuplicarInsertaUnaCopia()
        Dim l_nav As New Navegador("forms/rep/rep_campoReporte.aspx")
        l_nav.Seleccionar("Valor")
        ' Duplicar fills the form with a copy of the chosen record.
        l_nav.Clic(Navegador.Botones & "imbDuplicar")
        Assert.Equal("Valor", l_nav.Valor("txt_nombre"))
        l_nav.Enviar(Campo("rep_campoReporte", "txt_codigo"), "CAM91", Campo("rep_campoReporte", "btn_guardar"), "Guardar")
        ' Saving with a new code inserts a second row; the original with CAM03 stays unchanged.
        Assert.Contains("<td>Valor</td><td>CAM03</td>", l_nav.Texto)
        Assert.Matches("grv_seleccionado"">\s*<td>.*</td><td>Valor</td><td>CAM91</td>", l_nav.Texto)
    End Sub
End Class
