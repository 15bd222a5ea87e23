Imports Xunit

''' <summary>Cada página del módulo abre con sus partes</summary>
Public Class PaginasTests

    ''' <summary>
    ''' Runs once per InlineData row; each row gives the page's table name plus a name and code that
    ''' must appear together in one grid row.
    ''' </summary>
    <Theory>
    <InlineData("rep_categoria", "Tesorería", "CAT11")>
    <InlineData("rep_reporte", "Existencias", "REP03")>
    <InlineData("rep_campoReporte", "Cliente", "CAM01")>
    <InlineData("rep_opcionReporte", "Exportar a PDF", "OPC01")>
    Public Sub MantenimientoAbreConGrillaFormularioYBotones(ByVal tabla As String, ByVal nombre As String, ByVal codigo As String)
        Dim l_nav As New Navegador("forms/rep/" & tabla & ".aspx")
        'maestra vertical: la grilla a la izquierda del formulario de formsV
        Assert.Contains("td_grilla"" style=""vertical-align:top", l_nav.Html)
        ' The name cell must come directly before the code cell in the same row.
        Assert.Contains("<td>" & nombre & "</td><td>" & codigo & "</td>", l_nav.Texto)
        ' The regex accepts any count, so the test does not depend on how many rows the table
        ' holds.
        Assert.Matches("\d+ registros", l_nav.Texto)
        'formulario en búsqueda: vacío y sin guardar
        Assert.Equal("", l_nav.Valor("txt_nombre"))
        ' Null means the save button is not rendered at all, which is stricter than being
        ' disabled.
        Assert.Null(l_nav.Elemento("btn_guardar"))
        Assert.NotNull(l_nav.Elemento("infPrincipal_pnl_informacion"))
        Assert.Contains(">" & tabla & "</a>", l_nav.Html)
        ' The first item link must be absent from the page.
        Assert.Null(l_nav.Elemento("lnk_item_0"))
        'el administrador de una empresa hoja puede todo, salvo eliminar sin registro
        Assert.True(l_nav.Habilitado("imbNuevo"))
        Assert.True(l_nav.Habilitado("imbBuscar"))
        Assert.False(l_nav.Habilitado("imbEliminar"))
    End Sub

    <Theory>
    <InlineData("rep_indicador")>
    <InlineData("rep_indicadorSM")>
    Public Sub IndicadorAbreConTituloArbolYVisor(ByVal pagina As String)
        Dim l_nav As New Navegador("forms/rep/" & pagina & ".aspx")
        Assert.Contains(">Indicadores</span>", l_nav.Texto)
        Assert.Contains(">Cartera</a>", l_nav.Texto)
        Assert.Contains("Visor de reportes (stand-in)", l_nav.Texto)
    End Sub

    <Fact>
    Public Sub ExportarReporteAbreConVisor()
        Dim l_nav As New Navegador("forms/rep/exportarReporte.aspx")
        ' ASP.NET AJAX scripts are served through ScriptResource.axd, so this reference shows that
        ' they were rendered.
        Assert.Contains("ScriptResource.axd", l_nav.Html)
        Assert.Contains("Visor de reportes (stand-in)", l_nav.Texto)
    End Sub

    <Fact>
    Public Sub SinUsuarioVaAIngresar()
        ' HttpClient follows redirects by default, so RequestUri is the final address after the
        ' redirect of this request made without a session.
        Dim l_respuesta = New Net.Http.HttpClient().GetAsync(Navegador.Sitio & "forms/rep/rep_reporte.aspx").Result
        Assert.Contains("stubs/ingresar.aspx", l_respuesta.RequestMessage.RequestUri.ToString)
    End Sub
End Class
