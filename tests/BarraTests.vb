Imports Xunit

''' <summary>Ítems de la barra de herramientas: archivos del registro y definición del reporte</summary>
Public Class BarraTests
    ''' <summary>
    ''' Name prefix of the controls placed inside the popup's content area.
    ''' </summary>
    Private Const Contenido As String = "ctl00$cph_barra$popupInterno$ctl_contenido$"

    <Fact>
    Public Sub ArchivosListaYAdjuntaAlRegistro()
        Dim l_nav As New Navegador("forms/rep/rep_categoria.aspx")
        ' With no record selected, the toolbar renders no item.
        Assert.Null(l_nav.Elemento("lnk_item_0"))
        l_nav.Seleccionar("Cartera")
        ' ctl00 is the first toolbar item, which opens the attachments control in the popup.
        l_nav.Evento("ctl00$cph_barra$barraHerramientas$rpt_items$ctl00$lnk_item", "")
        Assert.Contains(">Archivos</span>", l_nav.Texto)
        ' The upload posts the page's hidden and text fields plus the button, as a browser would.
        l_nav.Subir(Contenido & "ful_archivo", "notas.txt", "hola", Contenido & "btn_adjuntar", "Adjuntar")
        Assert.Contains("<li>notas.txt</li>", l_nav.Texto)
        'otro registro no tiene ese archivo
        l_nav.Enviar(Navegador.Popup & "btn_aceptar", "Aceptar")
        l_nav.Seleccionar("Logística")
        l_nav.Evento("ctl00$cph_barra$barraHerramientas$rpt_items$ctl00$lnk_item", "")
        Assert.DoesNotContain("notas.txt", l_nav.Texto)
        'la confirmación de eliminar reemplaza al control en el popup
        l_nav.Clic(Navegador.Botones & "imbEliminar")
        Assert.Contains("¿Está seguro de eliminar el registro seleccionado?", l_nav.Texto)
        ' Once the confirmation takes the popup, the upload control is gone from the HTML.
        Assert.DoesNotContain("ful_archivo", l_nav.Html)
    End Sub

    <Fact>
    Public Sub RdlReporteReemplazaLaDefinicion()
        Dim l_nav As New Navegador("forms/rep/rep_reporte.aspx")
        l_nav.Seleccionar("Cartera vencida")
        ' ctl01 is the second toolbar item on this page.
        l_nav.Evento("ctl00$cph_barra$barraHerramientas$rpt_items$ctl01$lnk_item", "")
        Assert.Contains(">Definición del reporte</span>", l_nav.Texto)
        l_nav.Subir(Contenido & "ful_archivo", "cartera.rdl", "<Report/>", Contenido & "btn_cargar", "Cargar")
        Assert.Contains(">cartera.rdl</span>", l_nav.Texto)
        ' A second upload must replace the first, not add beside it.
        l_nav.Subir(Contenido & "ful_archivo", "cartera2.rdl", "<Report/>", Contenido & "btn_cargar", "Cargar")
        Assert.Contains(">cartera2.rdl</span>", l_nav.Texto)
        Assert.DoesNotContain("cartera.rdl", l_nav.Texto)
    End Sub
End Class
