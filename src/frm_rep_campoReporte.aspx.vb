Imports samm_logica
Imports capadatos
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports samm_controles

Partial Public Class frm_rep_campoReporte
Inherits FormularioASPX
    Implements System.Web.SessionState.IRequiresSessionState

    Private m_mvw As MultiView
    Private m_obj_formulario As formularioASCX
    Private m_str_tabla As String
    Private m_bln_puedeEliminar As Boolean

#Region "Propiedades"
    Public Property a_int_idRegistroSeleccionado() As Integer
        Get
            Return ViewState("a_int_idRegistroSeleccionado")
        End Get
        Set(ByVal value As Integer)
            ViewState("a_int_idRegistroSeleccionado") = value
        End Set
    End Property

#End Region


#Region "Eventos de Controles"

    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        'Identificamos la tabla que se esta ejecutando y se isertará como titulo
        m_str_tabla = Split(Split(Me.Request.Path, "/")(Me.Request.Path.Split("/"c).Length - 1), ".aspx")(0)

        'Inicializamos los controles
        s_inicializarControles()

        popup = popupInterno

    End Sub

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        s_inicializarBotones()

        If Not IsPostBack Then
            s_parametrosURL()

            'Procedimiento para grabar los parametros pasados a la pagina
            s_enlazarGrilla(sender, Nothing)

            If Me.Request.QueryString("id") <> "" Then
                s_seleccionarItemGrilla(Me, New CommandEventArgs("", Me.Request.QueryString("id")))
            End If

        End If

    End Sub


    Protected Sub barraHerramientas_AccionBarra(ByVal sender As Object, ByVal e As System.EventArgs) Handles barraHerramientas.AccionBarra
        s_accionBarra(CType(e, CommandEventArgs).CommandArgument)
    End Sub

    Protected Sub imbBuscar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imbBuscar.Click
        s_estadoInicial()
        If Me.m_obj_formulario.a_enu_estadoFormulario = enu_estadoFormulario.normal Then
            Me.s_enlazarGrilla(sender, New CommandEventArgs("ActualizaGrilla", Me.m_obj_formulario.f_str_obtenerFiltro))
            m_obj_formulario.Focus()
        Else
            Me.m_obj_formulario.a_enu_estadoFormulario = enu_estadoFormulario.normal
            a_int_idRegistroSeleccionado = 0
            s_llenarInformacion()
        End If
    End Sub

    Protected Sub imbNuevo_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imbNuevo.Click

        'Llevamos el formulario al estado inicial
        s_estadoInicial()
        Me.m_obj_formulario.Focus()

        Me.m_obj_formulario.a_enu_estadoFormulario = enu_estadoFormulario.nuevo

        'Enlazamos la informacion vacia
        s_llenarInformacion()

    End Sub

    Protected Sub imbEliminar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imbEliminar.Click
        popupInterno.a_str_titulo = Resources.res_controles.eliminar
        popupInterno.a_str_control = ""
        popupInterno.a_bol_mostrarSAMM = True

        popupInterno.a_str_parametro = "eliminar|" & Resources.res_mensajes.confirmarEliminacion & "|" & m_str_tabla & "|" & Me.a_int_idRegistroSeleccionado

        popupInterno.a_bol_visible = True

        DirectCast(Page.Master.FindControl("upp_barra"), UpdatePanel).Update()
    End Sub
    Protected Sub imbGirar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imbGirar.Click
        Dim actual As Boolean

        'Consultamos la información del modo actual
        actual = web.f_bol_formularioHorizontal()

        'Grabamos la preferencia con base en la parametrizacion
        Dim preferencia As HttpCookie

        If actual Then
            preferencia = New HttpCookie("samm_disposicionPantalla", "1")
        Else
            preferencia = New HttpCookie("samm_disposicionPantalla", "0")
        End If

        preferencia.Expires = Date.Now.AddYears(100)
        Response.Cookies.Add(preferencia)

        'Redireccionamos para que se refresco la pagina
        Response.Redirect(Me.Request.RawUrl)


    End Sub

    Protected Sub Page_PreInit(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreInit
        'Agregamos un masterpage a la página
        If web.f_str_leerPreferencia("samm_disposicionPantalla") <> "" AndAlso web.f_str_leerPreferencia("samm_disposicionPantalla") <> "1" Then
            Me.MasterPageFile = "~/master/master/mas_grillaFormularioHorizontal.master"
        Else
            Me.MasterPageFile = "~/master/master/mas_grillaFormularioVertical.master"
        End If
    End Sub

    Protected Sub s_mostrarTab(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.s_mostrarTab(CType(e, CommandEventArgs).CommandArgument)
    End Sub
    Protected Sub s_seleccionarItemGrilla(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.a_int_idRegistroSeleccionado = CType(e, CommandEventArgs).CommandArgument

        'Cambiamos los permisos disponibles de acuerdo a cada registro seleccionado
        Me.barraHerramientas.a_str_parametrosLink = "archivos,t=arc&tab=" & m_str_tabla & "&id=" & a_int_idRegistroSeleccionado
        Me.barraHerramientas.a_bln_inhabilitarTodos = False
        Me.barraHerramientas.s_enlazar(True)

        'Abrimos el tab que se esta seleccionando
        Me.s_mostrarTab(Microsoft.VisualBasic.Right(m_mvw.Views(m_mvw.ActiveViewIndex).ID, m_mvw.Views(m_mvw.ActiveViewIndex).ID.Length - 4))
        Me.s_llenarInformacion()
        Me.m_obj_formulario.Focus()

        'Habilitamos los links para que se puedan ejecutar con el registro seleccionado
        Me.Tabs.s_habilitarLinks(a_int_idRegistroSeleccionado)

        'Habilitamos el botón eliminar de acuerdo al estado del registro actual
        If Me.m_bln_puedeEliminar Then
            imbEliminar.Enabled = Not Aplicacion.f_bln_registroPorDefecto(IIf(Me.m_obj_formulario.a_str_uid Is Nothing, "", Me.m_obj_formulario.a_str_uid))
        Else
            imbEliminar.Enabled = False
        End If

    End Sub

    Public Sub s_ordenarGrilla(ByVal sender As Object, ByVal e As EventArgs) Handles griPrincipal.Ordenar
        Me.s_estadoInicial()
    End Sub
    Public Sub s_paginarGrilla(ByVal sender As Object, ByVal e As EventArgs) Handles griPrincipal.Paginar
        Me.s_estadoInicial()
    End Sub

#End Region

#Region "Métodos Generales"

    Public Sub s_inicializarBotones()


        'Inicializamos los botones dependiento de los permisos
        Dim obj_seguridad As New Seguridad
        obj_seguridad.s_setPermisos(CInt(web.f_str_rolActual()))


        'Identificamos si la tabla que se esta ejecutando y se isertará como titulo
        m_bln_puedeEliminar = obj_seguridad.f_bln_tienePermiso(Split(Split(Me.Request.Path, "/")(Me.Request.Path.Split("/"c).Length - 1), ".aspx")(0), "eliminar")


        Me.imbImprimir.Enabled = obj_seguridad.f_bln_tienePermiso(Split(Split(Me.Request.Path, "/")(Me.Request.Path.Split("/"c).Length - 1), ".aspx")(0), "imprimir")
        Me.imbExportar.Enabled = obj_seguridad.f_bln_tienePermiso(Split(Split(Me.Request.Path, "/")(Me.Request.Path.Split("/"c).Length - 1), ".aspx")(0), "exportar")
        Me.imbBuscar.Enabled = obj_seguridad.f_bln_tienePermiso(Split(Split(Me.Request.Path, "/")(Me.Request.Path.Split("/"c).Length - 1), ".aspx")(0), "buscar")

        Me.m_obj_formulario.a_bln_puedeBuscar = Me.imbBuscar.Enabled
        If Not Me.IsPostBack Then Me.imbImprimir.OnClientClick = "javascript: popup_ventanaNuevo('" & m_str_tabla & "','imp');return false;"

        'La empresa actual en la raiz, entonces se pueden crear empresas nuevas y compartirlas
        If web.f_bln_empresaActualEsHoja() Then

            Me.imbNuevo.Enabled = obj_seguridad.f_bln_tienePermiso(Split(Split(Me.Request.Path, "/")(Me.Request.Path.Split("/"c).Length - 1), ".aspx")(0), "crear")
            Me.imbCompartir.Enabled = obj_seguridad.f_bln_tienePermiso(Split(Split(Me.Request.Path, "/")(Me.Request.Path.Split("/"c).Length - 1), ".aspx")(0), "compartir")
        Else
            If Aplicacion.f_bol_tablaMultiempresa("rep_campoReporte") Then
                Me.imbNuevo.Enabled = False
            Else
                Me.imbNuevo.Enabled = obj_seguridad.f_bln_tienePermiso(Split(Split(Me.Request.Path, "/")(Me.Request.Path.Split("/"c).Length - 1), ".aspx")(0), "crear")
                Me.imbCompartir.Enabled = obj_seguridad.f_bln_tienePermiso(Split(Split(Me.Request.Path, "/")(Me.Request.Path.Split("/"c).Length - 1), ".aspx")(0), "compartir")
            End If

        End If

        Me.imbDuplicar.ToolTip = web.f_str_textoDesdeArchivoRecurso("res_controles", "duplicar")
        Me.imbDuplicar.Enabled = obj_seguridad.f_bln_tienePermiso(Split(Split(Me.Request.Path, "/")(Me.Request.Path.Split("/"c).Length - 1), ".aspx")(0), "duplicar")
        Me.m_obj_formulario.a_bln_puedeCrear = Me.imbNuevo.Enabled

        Me.imbCompartir.OnClientClick = "javascript: popup_ventanaNuevo('" & m_str_tabla & "','com');return false;"
        Me.m_obj_formulario.a_bln_puedeEditar = obj_seguridad.f_bln_tienePermiso(Split(Split(Me.Request.Path, "/")(Me.Request.Path.Split("/"c).Length - 1), ".aspx")(0), "editar")

        'Parametrizamos el botón para girar la pagina
        If web.f_bol_formularioHorizontal() Then
            Me.imbGirar.ImageUrl = "~/images/botones/girarV.gif"
        Else
            Me.imbGirar.ImageUrl = "~/images/botones/girarH.gif"
        End If

        'Agregamos la funcionalidad para que el link funcione
        Me.imbAyuda.OnClientClick = "window.open('" & web.f_str_sitioWeb() & "/ayuda/indice/ayuda.aspx?frm=" & Split(Split(Me.Request.Path, "/")(Me.Request.Path.Split("/"c).Length - 1), "?")(0) & " ','_blank','');return false;"


        'Asignamos las funconalidades a los botones
        Me.imbColumnas.OnClientClick = "javascript: popup_ventanaNuevo('" & m_str_tabla & "','col');return false;"


    End Sub

    Public Sub s_inicializarControles()

        Me.s_crearViews()

        'Enlazamos la informacion inicial
        s_llenarInformacion()

        'Agregamos la multivista al control
        Me.Master.FindControl("form1").FindControl("cph_general").Controls.Add(m_mvw)

        'Enlazamos los tabs
        Me.Tabs.s_enlazar()

        'Habilitamos los links para que se puedan ejecutar con el registro seleccionado
        Me.barraHerramientas.s_enlazar(False)

        'Llevamos la pagina a su estado inicial
        If Not IsPostBack Then
            Me.s_estadoInicial()
        End If

    End Sub

    Public Sub s_llenarInformacion()

        'Enlazamos la informacion de la pagina con el html
        infPrincipal.a_str_textoHtml = web.f_str_controlToHtmlPlano(f_tbl_Informacion(), False)


        infPrincipal.a_str_tabla = m_str_tabla
        infPrincipal.a_int_id = Me.a_int_idRegistroSeleccionado
        infPrincipal.s_eligeTabla()

    End Sub
    Public Function f_tbl_Informacion() As Table

        'Creamos la tabla que va a contener la informacion
        Dim informacion As New Table

        'Decidimos los campos que se mostraran para un registro
        Dim fila As New TableRow
        Dim celda As TableCell

        celda = New TableCell()

        Dim rep_campoReporte As New capadatos.samm_datos.rep_campoReporte(Me.a_int_idRegistroSeleccionado, web.f_int_usuarioActual)

        celda.Controls.Add(New LiteralControl("<br/>"))
        Dim lbl_valor As New Label
        Dim lbl_etiqueta As New Label
        lbl_valor.CssClass = "lbl_textoInformacion"
        lbl_etiqueta.CssClass = "lbl_etiquetaInformacion"
        lbl_etiqueta.Text = Resources.res_metadata.rep_camporeporte_camporeporte & ": "
        lbl_valor.Text = rep_campoReporte.a_str_campoReporte

        celda.Controls.Add(lbl_etiqueta)
        celda.Controls.Add(New LiteralControl("<br/>"))
        celda.Controls.Add(lbl_valor)
        celda.Controls.Add(New LiteralControl("<br/>"))

        lbl_valor = New Label
        lbl_etiqueta = New Label
        lbl_valor.CssClass = "lbl_textoInformacion"
        lbl_etiqueta.CssClass = "lbl_etiquetaInformacion"
        lbl_etiqueta.Text = Resources.res_metadata.rep_camporeporte_camporeporte_codigo & ": "
        lbl_valor.Text = rep_campoReporte.a_str_campoReporte_codigo

        celda.Controls.Add(lbl_etiqueta)
        celda.Controls.Add(New LiteralControl("<br/>"))
        celda.Controls.Add(lbl_valor)

        rep_campoReporte = Nothing

        fila.Controls.Add(celda)
        informacion.Controls.Add(fila)

        Return informacion

    End Function

    Protected Sub s_mostrarTab(ByVal p_str_nombreControl As String)

        m_mvw.SetActiveView(m_mvw.FindControl("svw_" & p_str_nombreControl))

        Dim met As System.Reflection.MethodInfo
        Dim ctr As Object = m_mvw.Controls(m_mvw.ActiveViewIndex).FindControl(p_str_nombreControl)
        met = ctr.GetType.GetMethod("s_enlazar")

        Try
            met.Invoke(ctr, New Object() {Me.a_int_idRegistroSeleccionado})
        Catch ex As Exception
            Throw New Exception("Error no controlado: " & If(ex.InnerException, ex).Message, If(ex.InnerException, ex))
        End Try


    End Sub

    Public Sub s_crearViews()
        'Obtenemos los tabs que vendran segun la tabla
        Dim dtt_informacion As DataTable = capadatos.samm_datos.gui_funcionalidad.f_dttgui_funcionalidades("id_tipofuncionalidad=" & GUI.enu_gui_tipoRegistro.TabForm & " and nombreControl='" & m_str_tabla.Replace("'", "''") & "'", "", "", "")

        'Validamos si hay resultados en el datatable
        If dtt_informacion.Rows.Count > 0 Then

            Dim int_funcionalidad As Integer = CInt(dtt_informacion.Rows(0)("id"))

            'Creamos cada uno de los views dependiendo de los TABS arrojados
            dtt_informacion = capadatos.samm_datos.gui_funcionalidad.f_dttgui_funcionalidades("id_tipofuncionalidad=" & GUI.enu_gui_tipoRegistro.Tab & " and id_funcionalidad=" & int_funcionalidad, "orden", "", "")

            Dim viw As View
            Dim tbl_control As Table
            Dim tbr_control As TableRow
            Dim tbc_control As TableCell

            m_mvw = New MultiView

            Dim ctr As Control
            Dim img_imagen As Image
            Dim str_nombreControl As String


            For Each dtw_controles As DataRow In dtt_informacion.Rows

                'creamos cada uno de los views con sus respectivos controles
                'creamos la vista
                viw = New View
                viw.ID = "svw_" & dtw_controles("nombreControl")
                tbl_control = New Table
                tbl_control.CellPadding = 0
                tbl_control.CellSpacing = 0
                tbl_control.Width = New Unit(100, UnitType.Percentage)


                'creamos la fila para el primer control
                tbr_control = New TableRow
                tbc_control = New TableCell
                tbc_control.ColumnSpan = 3
                tbc_control.CssClass = "tbl_marcoFormulario"

                If dtw_controles("nombreControl") <> m_str_tabla Then
                    str_nombreControl = dtw_controles("nombreControl")
                    ctr = Me.LoadControl("../../controles/rep/" & str_nombreControl & ".ascx")

                Else

                    str_nombreControl = m_str_tabla
                    'Cargamos el control que esta especificado en las tabla del GUI
                    If web.f_str_leerPreferencia("samm_disposicionPantalla") <> "" AndAlso web.f_str_leerPreferencia("samm_disposicionPantalla") <> "1" Then
                        ctr = Me.LoadControl("../../controles/formsH/" & str_nombreControl & ".ascx")
                    Else
                        ctr = Me.LoadControl("../../controles/formsV/" & str_nombreControl & ".ascx")
                    End If
                    m_obj_formulario = CType(ctr, formularioASCX)

                    'asignamos el evento para que cada vez que se actualize el control, pueda actualizar la grilla
                    AddHandler CType(ctr, formularioASCX).ActualizaGrilla, AddressOf s_enlazarGrilla

                End If

                ctr.ID = str_nombreControl
                tbc_control.Controls.Add(ctr)
                tbr_control.Controls.Add(tbc_control)
                tbl_control.Controls.Add(tbr_control)

                'agregamos el pie de pagina
                tbr_control = New TableRow
                tbc_control = New TableCell
                'siguiendo los estilosde la grilla
                img_imagen = New Image
                img_imagen.ImageUrl = "../../images/interfaz/pieFormIzq.png"

                tbc_control.Controls.Add(img_imagen)
                tbc_control.HorizontalAlign = HorizontalAlign.Left
                tbc_control.Width = New Unit(8, UnitType.Pixel)

                tbr_control.Controls.Add(tbc_control)

                tbc_control = New TableCell
                tbc_control.CssClass = "td_pieFormulario"
                tbr_control.Controls.Add(tbc_control)

                'siguiendo los estilosde la grilla
                tbc_control = New TableCell
                img_imagen = New Image
                img_imagen.ImageUrl = "../../images/interfaz/pieFormDer.png"

                tbc_control.Controls.Add(img_imagen)
                tbc_control.HorizontalAlign = HorizontalAlign.Right
                tbc_control.Width = New Unit(8, UnitType.Pixel)

                tbr_control.Controls.Add(tbc_control)


                tbl_control.Controls.Add(tbr_control)
                viw.Controls.Add(tbl_control)

                m_mvw.Views.Add(viw)
            Next

            'Asiganmos el index a la primer vista creada siempre que exista
            m_mvw.ActiveViewIndex = 0
            m_mvw.ID = "mvw_secciones"

        End If

    End Sub

    Public Sub s_enlazarGrilla(ByVal sender As Object, ByVal e As EventArgs)

        'Creamos las variables que necesitamos para esta funcionalidad
        Dim str_filtro As String = ""

        'Definimos los valores segun los parametros enviados
        If e IsNot Nothing AndAlso TypeOf (e) Is CommandEventArgs Then
            If CType(e, CommandEventArgs).CommandName.ToLower = "actualizagrilla" Then
                str_filtro = CType(e, CommandEventArgs).CommandArgument
            ElseIf CType(e, CommandEventArgs).CommandName.ToLower = "guardarregistro" Then
                str_filtro = griPrincipal.a_str_filtro

                'Si la columna es la predeterminada, entonces seleccionamos el primer item
                If Session("columna_Ordenar") = "fechaModificacion" Or Session("columna_Ordenar") = Nothing Then
                    griPrincipal.a_int_indiceSeleccionado = 0
                End If

                griPrincipal.a_int_valorSeleccionado = m_obj_formulario.a_int_idRegistroSeleccionado
                s_seleccionarItemGrilla(Me, New CommandEventArgs("", m_obj_formulario.a_int_idRegistroSeleccionado))
            End If
        Else
            str_filtro = griPrincipal.a_str_filtro
        End If
        If str_filtro Is Nothing Then str_filtro = ""


        'Agregamos la funcionalidad para el botón de exportar de acuerdo al filtro
        imbExportar.OnClientClick = "javascript: window.open('../../forms/general/exportarDatos.aspx?tbl=" & m_str_tabla & "&f=" & str_filtro.Replace("'%", "alt_491").Replace("%'", "alt_492").Replace("'", "alt_39") & "','_blank');return false;"
        DirectCast(Page.Master.FindControl("upp_botones"), UpdatePanel).Update()

        Dim dtt_temporal As DataTable
        dtt_temporal = capadatos.samm_datos.rep_campoReporte.f_dttrep_campoReportes(str_filtro, "1", "count(*) as cuenta", web.f_str_empresaActual("rep_campoReporte"))
        griPrincipal.s_establecerCantidadTotalRegistros(CInt(dtt_temporal.Rows(0)("cuenta")))

        dtt_temporal = capadatos.samm_datos.rep_campoReporte.f_dttrep_campoReportes(str_filtro, " fechaModificacion DESC ", Aplicacion.f_str_topBusquedas(str_filtro, griPrincipal.s_obtenerNumeroRegistros()) & web.f_str_columnasGrilla("rep_campoReporte", False, True, False), IIf(Aplicacion.f_bol_tablaMultiempresa("rep_campoReporte"), web.f_str_empresaActual, ""))
        griPrincipal.a_str_filtro = str_filtro
        griPrincipal.s_enlazar(dtt_temporal, False)

        'Si solo existe un registro en la busqueda, seleccionamos automáticamente el elemento
        If dtt_temporal.Rows.Count = 1 And Not m_obj_formulario.a_enu_estadoFormulario = enu_estadoFormulario.nuevo Then
            griPrincipal.a_int_indiceSeleccionado = 0
            s_seleccionarItemGrilla(griPrincipal, New CommandEventArgs("seleccion", dtt_temporal.Rows(0)("id")))
        Else
            s_llenarInformacion()
        End If

    End Sub
    Public Sub s_estadoInicial()

        'Dejamos los valores ocultos de la página en cero
        a_int_idRegistroSeleccionado = 0

        'Reseteamos la grilla
        griPrincipal.a_int_indiceSeleccionado = -1
        griPrincipal.a_int_valorSeleccionado = 0

        'Cambiamos el estado del formulario a nuevo
        m_obj_formulario.a_int_idRegistroSeleccionado = 0
        If Not IsPostBack Then
            m_obj_formulario.a_enu_estadoFormulario = enu_estadoFormulario.normal
        End If
        'Abrimos el tab principal
        s_mostrarTab(m_str_tabla)

        'inhabilitamos todos los links
        Me.Tabs.s_inhabilitarLinks()

        'Inhabilitamos el botón eliminar
        imbEliminar.Enabled = False

        'Inhabilitamos todos los botones de la barra de herramientas
        Me.barraHerramientas.a_bln_inhabilitarTodos = True
        Me.barraHerramientas.s_enlazar(False)

        'Removemos la selección de cualquier item en la grilla
        Me.s_removerSeleccionGrilla(griPrincipal)

    End Sub


    Private Sub s_accionBarra(ByVal p_str_comando As String)

        'Obtenemos los labels que se presentaran en el popup
        Dim rm As System.Resources.ResourceManager
        'Obtenemos el módulo actual para capturar los mensajes que le corresponden
        Dim str_modulo As String = Me.Request.Url.Segments(Me.Request.Url.Segments.Length - 2).Substring(0, 3)
        rm = New System.Resources.ResourceManager("Resources.res_etiquetas_" & str_modulo, System.Reflection.Assembly.Load("App_GlobalResources"))

        popup.a_str_titulo = rm.GetString(p_str_comando.Split("|"c)(1))

        popup.a_str_control = str_modulo & "/" & p_str_comando.Split("|"c)(1) & ".ascx"
        popup.a_bol_visible = True

    End Sub

    Protected Sub popup_aceptar(ByVal sender As Object, ByVal e As System.EventArgs) Handles popupInterno.aceptar
        'Guardamos la información y enlazamos la respectiva grilla
        If e IsNot Nothing Then
            If CType(e, CommandEventArgs).CommandName = "aceptarConfirmar" AndAlso CType(e, CommandEventArgs).CommandArgument = "eliminar" Then

                'buscamos el id de la empresa a la cual el usuario va a eliminar
                Dim str_resultado As String = ""

                Dim rep_campoReporte As New capadatos.samm_datos.rep_campoReporte(web.f_int_usuarioActual)

                rep_campoReporte.a_int_id = Me.a_int_idRegistroSeleccionado
                rep_campoReporte.a_bol_active = False
                str_resultado = rep_campoReporte.f_strActivar(Nothing)

                If str_resultado <> "" Then
                    Throw New Exception(str_resultado)
                Else
                    Me.m_obj_formulario.a_enu_estadoFormulario = enu_estadoFormulario.normal
                    s_enlazarGrilla(Nothing, Nothing)

                    Me.s_estadoInicial()
                End If

            End If
            DirectCast(Page.Master.FindControl("upp_detalle"), UpdatePanel).Update()
        End If
    End Sub

    Private Sub s_parametrosURL()

        'Disparamos un nuevo registro si viene el parametro por URL
        If Me.Request.QueryString("nuevo") = "1" Then
            imbNuevo_Click(Nothing, Nothing)
        End If

        'Cargamos el id en la grilla si viene el parámetro por URL
        If Me.Request.QueryString("id") <> "" Then
            a_int_idRegistroSeleccionado = Me.Request.QueryString("id")
            griPrincipal.a_int_valorSeleccionado = Me.Request.QueryString("id")
            griPrincipal.a_str_filtro = "id=" & a_int_idRegistroSeleccionado
            griPrincipal.a_int_indiceSeleccionado = 0

            'Abrimos el tab principal
            s_mostrarTab(m_str_tabla)


        End If

        'Asignamos un filtro si viene por URL
        If Me.Request.QueryString("qry") <> "" Then
            If griPrincipal.a_str_filtro <> "" Then griPrincipal.a_str_filtro &= " and "
            griPrincipal.a_str_filtro &= web.f_str_filtroUrl(Me.Request.QueryString("qry"))
        End If

    End Sub

#End Region



    Protected Sub imbDuplicar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imbDuplicar.Click
        Me.m_obj_formulario.a_enu_estadoFormulario = enu_estadoFormulario.duplicado
        s_estadoInicial()
        Me.m_obj_formulario.Focus()

        s_llenarInformacion()
    End Sub


End Class
