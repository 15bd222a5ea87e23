Imports Xunit

''' <summary>Eliminar, paginar y ordenar, girar, parámetros de la URL y permisos</summary>
Public Class MantenimientoTests

    <Fact>
    Public Sub EliminarConfirmadoQuitaElRegistroYCancelarNoCambiaNada()
        Dim l_nav As New Navegador("forms/rep/rep_campoReporte.aspx")
        l_nav.Seleccionar("Cliente")
        ' Eliminar opens a confirmation popup rather than deleting at once.
        l_nav.Clic(Navegador.Botones & "imbEliminar")
        Assert.Contains(">Eliminar</span>", l_nav.Texto)
        Assert.Contains("¿Está seguro de eliminar el registro seleccionado?", l_nav.Texto)
        ' Cancel closes the popup and leaves the record in the grid.
        l_nav.Enviar(Navegador.Popup & "btn_cancelar", "Cancelar")
        Assert.Null(l_nav.Elemento("popupInterno_pnl_popup"))
        Assert.Contains("<td>Cliente</td>", l_nav.Texto)
        l_nav.Seleccionar("Fecha")
        l_nav.Clic(Navegador.Botones & "imbEliminar")
        ' Accepting deletes only the chosen row; afterwards no record is selected, so Delete is
        ' disabled.
        l_nav.Enviar(Navegador.Popup & "btn_aceptar", "Aceptar")
        Assert.DoesNotContain("<td>Fecha</td>", l_nav.Texto)
        Assert.Contains("<td>Cliente</td>", l_nav.Texto)
        Assert.False(l_nav.Habilitado("imbEliminar"))
    End Sub

    <Fact>
    Public Sub PaginarYOrdenarLaGrilla()
        Dim l_nav As New Navegador("forms/rep/rep_categoria.aspx")
        ' Ventas is not on the first page.
        Assert.DoesNotContain("<td>Ventas</td>", l_nav.Texto)
        ' GridView page arguments count from one, so Page$2 is the second page.
        l_nav.Evento(Navegador.Grilla, "Page$2")
        Assert.Contains("<td>Ventas</td><td>CAT01</td>", l_nav.Texto)
        'ordenar vuelve a la primera página, por la columna elegida; otra vez, al revés
        l_nav.Evento(Navegador.Grilla, "Sort$categoria_codigo")
        Assert.Matches("Select\$0'\)"">Seleccionar</a></td><td>Ventas</td><td>CAT01</td>", l_nav.Texto)
        l_nav.Evento(Navegador.Grilla, "Sort$categoria_codigo")
        Assert.Matches("Select\$0'\)"">Seleccionar</a></td><td>Tesorería</td><td>CAT11</td>", l_nav.Texto)
    End Sub

    <Fact>
    Public Sub GirarCambiaLaMaestraYElFormulario()
        Dim l_nav As New Navegador("forms/rep/rep_reporte.aspx")
        ' The rotate button swaps its image between girarH and girarV along with the layout.
        Assert.Contains("girarH.gif", l_nav.Elemento("imbGirar"))
        l_nav.Clic(Navegador.Botones & "imbGirar")
        Assert.Contains("girarV.gif", l_nav.Elemento("imbGirar"))
        ' Rotated, the grid sits in a table cell, and each label shares a row with its input.
        Assert.Matches("<tr><td class=""td_grilla"">", l_nav.Html)
        Assert.Matches("</label></td>\s*<td><input", l_nav.Html)
        l_nav.Clic(Navegador.Botones & "imbGirar")
        Assert.Contains("girarH.gif", l_nav.Elemento("imbGirar"))
        ' Rotated back, each input moves to the row below its label.
        Assert.Matches("</label></td></tr>\s*<tr><td><input", l_nav.Html)
    End Sub

    <Fact>
    Public Sub ParametrosDeLaUrl()
        ' An id in the URL loads just that record into the form.
        Dim l_nav As New Navegador("forms/rep/rep_reporte.aspx?id=2")
        Assert.Contains("1 registros", l_nav.Texto)
        Assert.Equal("Compras por proveedor", l_nav.Valor("txt_nombre"))
        ' nuevo=1 opens an empty form that can be saved.
        l_nav.Abrir("forms/rep/rep_reporte.aspx?nuevo=1")
        Assert.Equal("", l_nav.Valor("txt_nombre"))
        Assert.NotNull(l_nav.Elemento("btn_guardar"))
        ' A qry filter limits the grid, and the export link carries the same filter in its encoded
        ' form.
        l_nav.Abrir("forms/rep/rep_reporte.aspx?qry=reporte_codigo>'REP02'")
        Assert.Contains("2 registros", l_nav.Texto)
        Assert.Contains("<td>Existencias</td>", l_nav.Texto)
        Assert.Contains("exportarDatos.aspx?tbl=rep_reporte&f=reporte_codigo>alt_39REP02alt_39", l_nav.Texto)
        'una barra en la URL no cambia la tabla; lo que no es columna, operador y valor no es un filtro
        l_nav.Abrir("forms/rep/rep_opcionReporte.aspx?qry=opcionReporte_codigo<>'A/B'")
        Assert.Contains("<td>Exportar a PDF</td>", l_nav.Texto)
        ' A qry that is not column, operator and value makes the page answer with an error status;
        ' Leer then fails its success assertion, which raises TrueException.
        Assert.Throws(Of Sdk.TrueException)(Sub() l_nav.Abrir("forms/rep/rep_reporte.aspx?qry=1=1) or (1=1"))
    End Sub

    <Fact>
    Public Sub BotonesSegunRolYEmpresa()
        'rol de consulta: solo buscar
        Dim l_nav As New Navegador("forms/rep/rep_opcionReporte.aspx", "2")
        Assert.True(l_nav.Habilitado("imbBuscar"))
        For Each l_str_boton In {"imbNuevo", "imbDuplicar", "imbImprimir", "imbExportar", "imbCompartir"}
            Assert.False(l_nav.Habilitado(l_str_boton), l_str_boton)
        Next
        l_nav.Seleccionar("Exportar a PDF")
        ' Even with a record selected, or with nuevo=1 in the URL, this role gets neither Delete
        ' nor a save button.
        Assert.False(l_nav.Habilitado("imbEliminar"))
        Assert.Null(l_nav.Elemento("btn_guardar"))
        l_nav.Abrir("forms/rep/rep_categoria.aspx?nuevo=1")
        Assert.Null(l_nav.Elemento("btn_guardar"))
        'empresa que no es hoja: no se crea en una tabla multiempresa, sí en otra
        l_nav = New Navegador("forms/rep/rep_categoria.aspx", "3")
        Assert.False(l_nav.Habilitado("imbNuevo"))
        l_nav.Abrir("forms/rep/rep_campoReporte.aspx")
        Assert.True(l_nav.Habilitado("imbNuevo"))
        'los enlaces a los otros módulos llevan la tabla
        l_nav = New Navegador("forms/rep/rep_reporte.aspx")
        ' Print, share, columns, export and help links each carry the table name of the current
        ' page.
        Assert.Contains("popup_ventanaNuevo('rep_reporte','imp')", l_nav.Elemento("imbImprimir"))
        Assert.Contains("popup_ventanaNuevo('rep_reporte','com')", l_nav.Elemento("imbCompartir"))
        Assert.Contains("popup_ventanaNuevo('rep_reporte','col')", l_nav.Elemento("imbColumnas"))
        Assert.Contains("exportarDatos.aspx?tbl=rep_reporte&f=", l_nav.Elemento("imbExportar"))
        Assert.Contains("/ayuda/indice/ayuda.aspx?frm=rep_reporte.aspx", l_nav.Elemento("imbAyuda"))
    End Sub
End Class
