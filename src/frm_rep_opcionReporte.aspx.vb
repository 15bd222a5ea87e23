Option Explicit On

Imports System.Resources
Imports System.Reflection
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports controles.Utilidades
Imports samm_logica
Imports samm_logica.Utilidades

''' <summary>
''' Serves a list-and-detail maintenance page for report option records: a grid of records, a set of
''' tab views holding the main edit form and related user controls, an information panel and a
''' toolbar of image buttons. PreInit picks the master page from a layout cookie. Init builds the
''' tab views from the functionality table and loads the form control. Load applies role permissions
''' to the buttons and, on the first request, reads URL parameters and binds the grid. Selecting a
''' grid row stores its id in ViewState, and the tabs, info panel, toolbar links and deletion all
''' read that id; s_estadoInicial clears it along with the grid and form selection. The form raises
''' ActualizaGrilla back into s_enlazarGrilla, and deletion goes through a confirmation popup whose
''' accept event deactivates the record.
''' </summary>
Public Class frm_rep_opcionReporte
    Inherits FormularioASPX
    Implements IRequiresSessionState

    Protected WithEvents griPrincipal As Global.samm_controles.controles_grilla
    Protected WithEvents Tabs As Global.samm_controles.controles_generales_tabs
    Protected WithEvents imbNuevo As Global.controles.BotonImagen
    Protected WithEvents imbDuplicar As Global.controles.BotonImagen
    Protected WithEvents imbBuscar As Global.controles.BotonImagen
    Protected WithEvents imbEliminar As Global.controles.BotonImagen
    Protected WithEvents imbImprimir As Global.controles.BotonImagen
    Protected WithEvents imbColumnas As Global.controles.BotonImagen
    Protected WithEvents imbCompartir As Global.controles.BotonImagen
    Protected WithEvents imbExportar As Global.controles.BotonImagen
    Protected WithEvents imbGirar As Global.controles.BotonImagen
    Protected WithEvents imbAyuda As Global.controles.BotonImagen
    Protected WithEvents barraHerramientas As Global.samm_controles.controles_barraHerramientas
    Protected WithEvents popupInterno As Global.samm_controles.controles_general_popup
    Protected WithEvents lbl_tituloPagina As Global.System.Web.UI.WebControls.Label
    Protected WithEvents infPrincipal As Global.samm_controles.controles_general_informacion

    ''' <summary>
    ''' Holds one View per tab. It is created in s_crearViews and stays Nothing when no tab-form row
    ''' matches the page, so every later step that uses it depends on that row existing.
    ''' </summary>
    Private m_mvw As MultiView
    ''' <summary>
    ''' The main form control, loaded into the tab whose control name equals the page name. Its
    ''' state (noEditar, Nuevo, Duplicar) decides how the search, new, duplicate and grid-binding
    ''' handlers behave.
    ''' </summary>
    Private m_obj_formulario As formularioASCX
    ''' <summary>
    ''' The page file name without ".aspx", used as the table key for permissions, the tab lookup,
    ''' popups and toolbar links.
    ''' </summary>
    Private m_str_tabla As String
    ''' <summary>
    ''' Delete permission, recomputed on every request in s_inicializarBotones and checked when a
    ''' row is selected.
    ''' </summary>
    Private m_bln_puedeEliminar As Boolean

    ''' <summary>
    ''' Kept in ViewState so the selection survives postbacks. When nothing has been stored, CType
    ''' of Nothing yields 0, which the page treats as no record selected.
    ''' </summary>
    Public Property a_int_idRegistroSeleccionado() As Integer
        Get
            Return CType(ViewState("a_int_idRegistroSeleccionado"), Integer)
        End Get
        Set(ByVal value As Integer)
            ViewState("a_int_idRegistroSeleccionado") = value
        End Set
    End Property

    ''' <summary>
    ''' Runs before ViewState is restored, so the dynamically loaded tab controls exist in time to
    ''' recover their state and raise postback events. The table name is the last path segment cut
    ''' at ".aspx", so "/forms/rep/frm_rep_opcionReporte.aspx" gives "frm_rep_opcionReporte". It
    ''' must be set before s_inicializarControles, which looks up the tabs by it.
    ''' </summary>
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        'Se asigna el nombre de la tabla
        Me.m_str_tabla = Split(Me.Request.Path.Split("/"C)(Me.Request.Path.Split("/"C).Length - 1), ".aspx")(0)

        '''''''''''''''''''''''''''''''''''''''''''''''''
        'métodos propios de la ventana
        Call s_inicializarControles()
        '''''''''''''''''''''''''''''''''''''''''''''''''

        '''''''''''''''''''''''''''''''''''''''''''''''''
        'métodos y metadatas del popup base
        Me.popup = popupInterno
        '''''''''''''''''''''''''''''''''''''''''''''''''

    End Sub

    ''' <summary>
    ''' s_inicializarBotones runs on every request because button enablement and m_bln_puedeEliminar
    ''' are not kept between requests.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Call s_inicializarBotones()

        If Not IsPostBack Then
            'Se evalúan los posibles parámetros que ingresaron por URL
            Call s_parametrosURL()

            ' Passing Nothing as the arguments makes s_enlazarGrilla use the filter that
            ' s_parametrosURL left on the grid, for example "id=7".
            Call s_enlazarGrilla(sender, Nothing)

            If Request.QueryString("id") <> "" Then
                ' Selects the requested record so the tabs, info panel and toolbar show it; the
                ' CInt in s_seleccionarItemGrilla needs a numeric id.
                s_seleccionarItemGrilla(Me, New CommandEventArgs("", Request.QueryString("id")))
            End If
        End If

    End Sub

    Protected Sub barraHerramientas_AccionBarra(ByVal sender As Object, ByVal e As EventArgs) Handles barraHerramientas.AccionBarra
        ' The toolbar sends a pipe-separated command whose second part names the popup control and
        ' its label.
        Call s_accionBarra(CType(e, CommandEventArgs).CommandArgument)
    End Sub

    Protected Sub imbBuscar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imbBuscar.Click
        ' The selection is cleared before the form state is checked, so neither branch keeps the
        ' previous record.
        s_estadoInicial()
        ' A click while the form is in new or edit mode only switches it to search mode (noEditar)
        ' and clears the panel. A click while it is already in noEditar runs the search with the
        ' filter the form builds.
        If m_obj_formulario.a_enu_estadoFormulario = enu_estadoFormulario.noEditar Then
            Call s_enlazarGrilla(sender, New CommandEventArgs("ActualizaGrilla", m_obj_formulario.f_str_obtenerFiltro))
            m_obj_formulario.Focus()
        Else
            m_obj_formulario.a_enu_estadoFormulario = enu_estadoFormulario.noEditar
            a_int_idRegistroSeleccionado = 0

            Call s_llenarInformacion()
        End If
    End Sub

    Protected Sub imbNuevo_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imbNuevo.Click
        Call s_estadoInicial()
        m_obj_formulario.Focus()

        m_obj_formulario.a_enu_estadoFormulario = enu_estadoFormulario.Nuevo

        Call s_llenarInformacion()

    End Sub

    Protected Sub imbEliminar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imbEliminar.Click
        ' The popup parameter is pipe-delimited: the action "eliminar", the confirmation message,
        ' the table name and the selected id. popup_aceptar later matches the "eliminar" argument
        ' when the user confirms.
        popupInterno.a_str_titulo = Resources.res_controles.eliminar
        popupInterno.a_str_control = ""
        popupInterno.a_bol_mostrarSAMM = True
        popupInterno.a_str_parametro = "eliminar|" & Resources.res_mensajes.confirmarEliminacion & "|" & m_str_tabla & "|" & a_int_idRegistroSeleccionado
        popupInterno.a_bol_visible = True

        ' The toolbar update panel is refreshed so the popup appears after a partial postback.
        DirectCast(Page.Master.FindControl("upp_barra"), UpdatePanel).Update()

    End Sub

    Protected Sub imbGirar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imbGirar.Click
        Dim l_cok_preferencia As HttpCookie

        ' PreInit maps a cookie value of "1", or no value, to the vertical master and any other
        ' value to the horizontal master, so the value written here selects the master for the
        ' next request.
        If web.f_bol_formularioHorizontal() Then
            'grilla y tabs superiores
            l_cok_preferencia = New HttpCookie("samm_disposicionPantalla", "1")
        Else
            'tabs 
            l_cok_preferencia = New HttpCookie("samm_disposicionPantalla", "0")
        End If

        ' A 100-year expiry keeps the layout choice in that browser indefinitely.
        l_cok_preferencia.Expires = DateTime.Now.AddYears(100)

        Response.Cookies.Add(l_cok_preferencia)
        ' Redirecting starts a new request, so PreInit can apply the new master page; a master
        ' page cannot be changed later in the page life cycle.
        Response.Redirect(Request.RawUrl)
    End Sub

    ''' <summary>
    ''' The master page can only be set at this stage. s_crearViews repeats the same cookie test to
    ''' choose between the formsH and formsV form controls, so the form matches the master.
    ''' </summary>
    Protected Sub Page_PreInit(ByVal sender As Object, ByVal e As EventArgs) Handles Me.PreInit
        'formulatio vertical
        If web.f_str_leerPreferencia("samm_disposicionPantalla") <> "" AndAlso web.f_str_leerPreferencia("samm_disposicionPantalla") <> "1" Then
            Me.MasterPageFile = "~/master/master/mas_grillaFormularioHorizontal.master"
        Else
            'grilla en lado derecho y tabs arriba
            Me.MasterPageFile = "~/master/master/mas_grillaFormularioVertical.master"
        End If
    End Sub

    ''' <summary>
    ''' Event-handler form of s_mostrarTab: the CommandArgument carries the control name of the tab
    ''' to show.
    ''' </summary>
    Protected Sub s_mostrarTab(ByVal sender As Object, ByVal e As EventArgs)
        s_mostrarTab(CType(e, CommandEventArgs).CommandArgument)
    End Sub

    Protected Sub s_seleccionarItemGrilla(ByVal sender As Object, ByVal e As EventArgs)
        ' CInt throws if the argument is not numeric.
        a_int_idRegistroSeleccionado = CInt(CType(e, CommandEventArgs).CommandArgument)
        ' The link passes the table and record to the files feature, for example
        ' "archivos,t=arc&tab=frm_rep_opcionReporte&id=42".
        barraHerramientas.a_str_parametrosLink = "archivos,t=arc&tab=" & Me.m_str_tabla & "&id=" & a_int_idRegistroSeleccionado
        barraHerramientas.a_bln_inhabilitarTodos = False
        barraHerramientas.s_enlazar(True)

        ' Rebinds the currently active tab with the new id. The control name is the view ID minus
        ' its 4-character "svw_" prefix, so "svw_frm_rep_opcionReporte" gives
        ' "frm_rep_opcionReporte".
        s_mostrarTab(Right(m_mvw.Views(m_mvw.ActiveViewIndex).ID, m_mvw.Views(m_mvw.ActiveViewIndex).ID.Length - 4))
        s_llenarInformacion()

        'Requerido para que se mantenga el scroll en la pantalla (por ejemplo cuando se hace una selección en el combo de la grilla)
        m_obj_formulario.Focus()

        Tabs.s_habilitarLinks(a_int_idRegistroSeleccionado)
        If m_bln_puedeEliminar Then
            ' Even with delete permission, a record that Aplicacion reports as a default record
            ' cannot be deleted; a Nothing uid is passed as an empty string.
            imbEliminar.Enabled = Not Aplicacion.f_bln_registroPorDefecto(CStr(IIf(m_obj_formulario.a_str_uid Is Nothing, "", m_obj_formulario.a_str_uid)))
        Else
            imbEliminar.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Sorting or paging changes the grid rows, so the previous selection is dropped.
    ''' </summary>
    Public Sub s_ordenarGrilla(ByVal sender As Object, ByVal e As System.EventArgs) Handles griPrincipal.Ordenar
        Call s_estadoInicial()
    End Sub

    Public Sub s_paginarGrilla(ByVal sender As Object, ByVal e As System.EventArgs) Handles griPrincipal.Paginar
        Call s_estadoInicial()
    End Sub

    ''' <summary>
    ''' Enables each button from the current role's permissions on this page and passes the search,
    ''' create and edit rights to the form control, which must already have been loaded during Init.
    ''' </summary>
    Public Sub s_inicializarBotones()
        Dim l_obj_seguridad As New Seguridad()

        l_obj_seguridad.s_setPermisos(CInt(web.f_str_rolActual))

        m_bln_puedeEliminar = l_obj_seguridad.f_bln_tienePermiso(Split(Me.Request.Path.Split("/"C)(Me.Request.Path.Split("/"C).Length - 1), ".aspx")(0), "eliminar")

        imbImprimir.Enabled = l_obj_seguridad.f_bln_tienePermiso(Split(Me.Request.Path.Split("/"C)(Me.Request.Path.Split("/"C).Length - 1), ".aspx")(0), "imprimir")
        imbExportar.Enabled = l_obj_seguridad.f_bln_tienePermiso(Split(Me.Request.Path.Split("/"C)(Me.Request.Path.Split("/"C).Length - 1), ".aspx")(0), "exportar")
        imbBuscar.Enabled = l_obj_seguridad.f_bln_tienePermiso(Split(Me.Request.Path.Split("/"C)(Me.Request.Path.Split("/"C).Length - 1), ".aspx")(0), "buscar")
        m_obj_formulario.a_bln_puedeBuscar = imbBuscar.Enabled

        ' The print script is assigned only on the first request.
        If Not IsPostBack Then
            imbImprimir.OnClientClick = "javascript: popup_ventanaNuevo('" & m_str_tabla & "','imp');return false;"
        End If

        ' When the current company is a leaf, create and share follow permissions. In a non-leaf
        ' company, a multi-company table disables create and leaves share unchanged, while other
        ' tables still follow permissions.
        If web.f_bln_empresaActualEsHoja Then
            imbNuevo.Enabled = l_obj_seguridad.f_bln_tienePermiso(Split(Me.Request.Path.Split("/"C)(Me.Request.Path.Split("/"C).Length - 1), ".aspx")(0), "crear")
            imbCompartir.Enabled = l_obj_seguridad.f_bln_tienePermiso(Split(Me.Request.Path.Split("/"C)(Me.Request.Path.Split("/"C).Length - 1), ".aspx")(0), "compartir")
        Else
            If Aplicacion.f_bol_tablaMultiempresa("rep_opcionReporte") Then
                'Las tablas multiempresa no se pueden crear en una empresa NO hoja
                imbNuevo.Enabled = False
            Else
                imbNuevo.Enabled = l_obj_seguridad.f_bln_tienePermiso(Split(Me.Request.Path.Split("/"C)(Me.Request.Path.Split("/"C).Length - 1), ".aspx")(0), "crear")
                imbCompartir.Enabled = l_obj_seguridad.f_bln_tienePermiso(Split(Me.Request.Path.Split("/"C)(Me.Request.Path.Split("/"C).Length - 1), ".aspx")(0), "compartir")
            End If
        End If

        imbDuplicar.ToolTip = web.f_str_textoDesdeArchivoRecurso("res_controles", "duplicar")
        imbDuplicar.Enabled = l_obj_seguridad.f_bln_tienePermiso(Split(Me.Request.Path.Split("/"C)(Me.Request.Path.Split("/"C).Length - 1), ".aspx")(0), "duplicar")

        ' The form receives the final create right, including the multi-company rule above.
        m_obj_formulario.a_bln_puedeCrear = imbNuevo.Enabled
        imbCompartir.OnClientClick = "javascript: popup_ventanaNuevo('" & m_str_tabla & "','com');return false;"

        m_obj_formulario.a_bln_puedeEditar = l_obj_seguridad.f_bln_tienePermiso(Split(Me.Request.Path.Split("/"C)(Me.Request.Path.Split("/"C).Length - 1), ".aspx")(0), "editar")

        If web.f_bol_formularioHorizontal() Then
            imbGirar.ImageUrl = "~/images/botones/girarV.gif"
        Else
            imbGirar.ImageUrl = "~/images/botones/girarH.gif"
        End If

        ' The help page receives the page file name, with any "?" part removed.
        imbAyuda.OnClientClick = "window.open('" & web.f_str_sitioWeb() & "/ayuda/indice/ayuda.aspx?frm=" & Me.Request.Path.Split("/"C)(Me.Request.Path.Split("/"C).Length - 1).Split("?"C)(0) & " ','_blank','');return false;"

        imbColumnas.OnClientClick = "javascript: popup_ventanaNuevo('" & m_str_tabla & "','col');return false;"

    End Sub

    ''' <summary>
    ''' s_crearViews must run first because filling the info panel, adding the multiview to the
    ''' master's "cph_general" placeholder and resetting the state all use m_mvw or
    ''' m_obj_formulario.
    ''' </summary>
    Public Sub s_inicializarControles()
        Call s_crearViews()
        Call s_llenarInformacion()

        Master.FindControl("form1").FindControl("cph_general").Controls.Add(m_mvw)

        Tabs.s_enlazar()
        barraHerramientas.s_enlazar(False)

        If Not IsPostBack Then
            ' Only the first request resets the state; on postbacks the selection comes back from
            ' ViewState.
            s_estadoInicial()
        End If

    End Sub

    ''' <summary>
    ''' Renders the information table as plain HTML for infPrincipal and tells it which table and
    ''' record it describes.
    ''' </summary>
    Public Sub s_llenarInformacion()
        infPrincipal.a_str_textoHtml = web.f_str_controlToHtmlPlano(f_tbl_Informacion(), False)
        infPrincipal.a_str_tabla = m_str_tabla
        infPrincipal.a_int_id = a_int_idRegistroSeleccionado
        infPrincipal.s_eligeTabla()
    End Sub

    ''' <summary>
    ''' Builds a one-cell table with two label/value pairs, the report option and its code. Labels
    ''' come from resource metadata and values from the data object loaded for the selected id and
    ''' the current user.
    ''' </summary>
    Public Function f_tbl_Informacion() As Table
        Dim l_tbl_tablaPrincipal As New Table()
        Dim l_tbr_principal As New TableRow()
        Dim l_tbc_principal As TableCell

        l_tbc_principal = New TableCell()
        Dim l_obj_datosPrincipal As New capadatos.samm_datos.rep_opcionReporte(a_int_idRegistroSeleccionado, web.f_int_usuarioActual())

        '''''''''''''''''''''''''''''''''''''''''''''''
        'Aquí va la sección de descripción
        l_tbc_principal.Controls.Add(New LiteralControl("<br/>"))
        Dim lbl_valores As New Label()
        Dim lbl_etiquetas As New Label()

        lbl_valores.CssClass = "lbl_textoInformacion"
        lbl_etiquetas.CssClass = "lbl_etiquetaInformacion"

        lbl_etiquetas.Text = Resources.res_metadata.rep_opcionreporte_opcionreporte & ": "
        lbl_valores.Text = l_obj_datosPrincipal.a_str_opcionReporte

        l_tbc_principal.Controls.Add(lbl_etiquetas)
        l_tbc_principal.Controls.Add(New LiteralControl("<br/>"))
        l_tbc_principal.Controls.Add(lbl_valores)
        l_tbc_principal.Controls.Add(New LiteralControl("<br/>"))


        ' New label instances are created for the second pair, because the first pair's labels are
        ' already placed in the cell.
        lbl_valores = New Label()
        lbl_etiquetas = New Label()

        lbl_valores.CssClass = "lbl_textoInformacion"
        lbl_etiquetas.CssClass = "lbl_etiquetaInformacion"

        lbl_etiquetas.Text = Resources.res_metadata.rep_opcionreporte_opcionreporte_codigo & ": "
        lbl_valores.Text = l_obj_datosPrincipal.a_str_opcionReporte_codigo

        l_tbc_principal.Controls.Add(lbl_etiquetas)
        l_tbc_principal.Controls.Add(New LiteralControl("<br/>"))
        l_tbc_principal.Controls.Add(lbl_valores)

        l_obj_datosPrincipal = Nothing

        l_tbr_principal.Controls.Add(l_tbc_principal)
        l_tbl_tablaPrincipal.Controls.Add(l_tbr_principal)
        Return l_tbl_tablaPrincipal

    End Function

    ''' <summary>
    ''' Activates the view named "svw_" plus the name, finds the control with that ID inside it and
    ''' calls its public s_enlazar method by reflection with the selected id. Each tab control
    ''' therefore only needs an s_enlazar method that accepts that integer.
    ''' </summary>
    Protected Sub s_mostrarTab(ByVal p_str_nombreControl As String)
        m_mvw.SetActiveView(CType(m_mvw.FindControl("svw_" & p_str_nombreControl), System.Web.UI.WebControls.View))

        Dim l_controlActualView As Object = m_mvw.Controls(m_mvw.ActiveViewIndex).FindControl(p_str_nombreControl)
        Dim l_obj_metodoEnlazar As MethodInfo = l_controlActualView.GetType.GetMethod("s_enlazar")
        Try
            l_obj_metodoEnlazar.Invoke(l_controlActualView, New Object() {a_int_idRegistroSeleccionado})
        Catch ex As Exception
            ' Invoke wraps exceptions thrown inside s_enlazar in a TargetInvocationException, so
            ' the inner exception's message and object are surfaced when present.
            Throw New Exception("Error no controlado: " & If(ex.InnerException, ex).Message, If(ex.InnerException, ex))
        End Try

    End Sub

    ''' <summary>
    ''' Reads the tab-form row whose control name is this page, then its child tab rows, and creates
    ''' one View per tab. Each View holds that tab's user control inside a framed table with a
    ''' three-cell footer row.
    ''' </summary>
    Public Sub s_crearViews()
        Dim l_dtb_funcionalidad As DataTable
        ' Single quotes in the name are doubled so the value stays inside the SQL string literal.
        l_dtb_funcionalidad = capadatos.samm_datos.gui_funcionalidad.f_dttgui_funcionalidades("id_tipofuncionalidad=" & capadatos.GUI.enu_gui_tipoRegistro.TabForm & " and nombreControl='" & Me.m_str_tabla.Replace("'", "''") & "'") 'Construye el sql y ejecuta el llenado del datatable

        If l_dtb_funcionalidad.Rows.Count > 0 Then

            'De acuerdo al tab que se seleccione, carga un nuevo control que tendrá la función de cargar el formulario de acuerdo con lo que el usuario seleccione
            Dim l_int_idFuncionalidad As Integer = CInt(l_dtb_funcionalidad.Rows(0)("id"))

            Dim l_obj_view As View
            ' Child tabs are selected by the parent row's id and sorted by "orden", which fixes
            ' the tab order and makes the first tab the default active view.
            l_dtb_funcionalidad = capadatos.samm_datos.gui_funcionalidad.f_dttgui_funcionalidades("id_tipofuncionalidad=" & capadatos.GUI.enu_gui_tipoRegistro.Tab & " and id_funcionalidad=" & l_int_idFuncionalidad, "orden")
            m_mvw = New MultiView

            Dim l_obj_controlDinamico As Control
            Dim l_str_nombreArchivo As String
            Dim l_tbl_elementosView As Table
            Dim l_tbr_elementosView As TableRow
            Dim l_tbc_elementosView As TableCell

            Dim l_img_pieFormulario As Image

            Dim l_dtr_pantallas As DataRow

            For Each l_dtr_pantallas In l_dtb_funcionalidad.Rows
                l_obj_view = New View
                ' The "svw_" prefix is what s_mostrarTab adds and s_seleccionarItemGrilla strips
                ' to map between tab names and views.
                l_obj_view.ID = "svw_" & l_dtr_pantallas("nombreControl")

                ''''''''''''''
                'Se crea la tabla general que va a contener al control
                l_tbl_elementosView = New Table
                l_tbl_elementosView.CellPadding = 0
                l_tbl_elementosView.CellSpacing = 0
                l_tbl_elementosView.Width = New Unit(100, UnitType.Percentage)
                l_tbr_elementosView = New TableRow
                l_tbc_elementosView = New TableCell
                ' Spanning three columns lets the content cell cover the three footer cells below
                ' it.
                l_tbc_elementosView.ColumnSpan = 3
                l_tbc_elementosView.CssClass = "tbl_marcoFormulario"

                ''''''''''''''

                If l_dtr_pantallas("nombreControl") <> Me.m_str_tabla Then
                    l_str_nombreArchivo = l_dtr_pantallas("nombreControl")
                    ' Tabs other than the main form load their control by name from the "rep"
                    ' controls folder.
                    l_obj_controlDinamico = LoadControl("../../controles/rep/" & l_str_nombreArchivo & ".ascx")
                Else
                    l_str_nombreArchivo = Me.m_str_tabla

                    ' Same cookie rule as Page_PreInit, so the loaded form matches the chosen
                    ' master page.
                    If web.f_str_leerPreferencia("samm_disposicionPantalla") <> "" AndAlso web.f_str_leerPreferencia("samm_disposicionPantalla") <> "1" Then

                        l_obj_controlDinamico = LoadControl("../../controles/formsH/" & l_str_nombreArchivo & ".ascx")
                    Else
                        l_obj_controlDinamico = LoadControl("../../controles/formsV/" & l_str_nombreArchivo & ".ascx")
                    End If

                    m_obj_formulario = CType(l_obj_controlDinamico, formularioASCX)

                    ' The form raises ActualizaGrilla after a search or save, which rebinds the
                    ' grid through s_enlazarGrilla.
                    AddHandler CType(l_obj_controlDinamico, formularioASCX).ActualizaGrilla, AddressOf Me.s_enlazarGrilla
                End If

                ' The control ID equals its tab name, which is what s_mostrarTab looks for inside
                ' the active view.
                l_obj_controlDinamico.ID = l_str_nombreArchivo
                l_tbc_elementosView.Controls.Add(l_obj_controlDinamico)
                l_tbr_elementosView.Controls.Add(l_tbc_elementosView)
                l_tbl_elementosView.Controls.Add(l_tbr_elementosView)

                ''''''''''''''
                'pie del formulario
                l_tbr_elementosView = New TableRow
                ' The footer row has 8-pixel image cells at both ends around a styled middle cell.
                l_tbc_elementosView = New TableCell

                l_img_pieFormulario = New Image
                l_img_pieFormulario.ImageUrl = "../../images/interfaz/pieFormIzq.png"
                l_tbc_elementosView.Controls.Add(l_img_pieFormulario)
                l_tbc_elementosView.HorizontalAlign = HorizontalAlign.Left
                l_tbc_elementosView.Width = New Unit(8, UnitType.Pixel)

                l_tbr_elementosView.Controls.Add(l_tbc_elementosView)

                l_tbc_elementosView = New TableCell
                l_tbc_elementosView.CssClass = "td_pieFormulario"

                l_tbr_elementosView.Controls.Add(l_tbc_elementosView)

                l_tbc_elementosView = New TableCell
                l_img_pieFormulario = New Image
                l_img_pieFormulario.ImageUrl = "../../images/interfaz/pieFormDer.png"
                l_tbc_elementosView.Controls.Add(l_img_pieFormulario)
                l_tbc_elementosView.HorizontalAlign = HorizontalAlign.Right
                l_tbc_elementosView.Width = New Unit(8, UnitType.Pixel)

                l_tbr_elementosView.Controls.Add(l_tbc_elementosView)
                l_tbl_elementosView.Controls.Add(l_tbr_elementosView)

                l_obj_view.Controls.Add(l_tbl_elementosView)
                m_mvw.Views.Add(l_obj_view)


            Next

            ' The first tab stays active until s_mostrarTab changes it.
            m_mvw.ActiveViewIndex = 0
            m_mvw.ID = "mvw_secciones"
        End If
    End Sub

    ''' <summary>
    ''' Works out the filter, refreshes the export link, counts the matching rows for the pager,
    ''' loads the rows newest-first and binds them; when exactly one row matches, it is selected
    ''' automatically.
    ''' </summary>
    Public Sub s_enlazarGrilla(ByVal sender As Object, ByVal e As EventArgs)
        Dim l_dtb_tabla As DataTable
        Dim l_str_filtro As String = ""

        ' "ActualizaGrilla" carries a new filter in its argument, and "GuardarRegistro" keeps the
        ' grid's filter and reselects the saved record. Any other command leaves the filter empty,
        ' while no arguments or non-command arguments reuse the grid's stored filter.
        If Not e Is Nothing AndAlso TypeOf (e) Is CommandEventArgs Then
            If CType(e, CommandEventArgs).CommandName.ToLower = "actualizagrilla" Then
                l_str_filtro = CStr(CType(e, CommandEventArgs).CommandArgument)
            ElseIf CType(e, CommandEventArgs).CommandName.ToLower = "guardarregistro" Then
                l_str_filtro = Me.griPrincipal.a_str_filtro
                'Si se cambió la llave primaria, se debe seleccionar el primer registro
                If Session("columna_Ordenar") = "fechaModificacion" Or Session("columna_Ordenar") = Nothing Then
                    ' With no sort column in the session, or a sort by modification date, the
                    ' saved record was modified most recently and comes first in the descending
                    ' order used below, so index 0 is selected.
                    griPrincipal.a_int_indiceSeleccionado = 0
                End If

                griPrincipal.a_int_valorSeleccionado = m_obj_formulario.a_int_idRegistroSeleccionado
                s_seleccionarItemGrilla(Me, New CommandEventArgs("", m_obj_formulario.a_int_idRegistroSeleccionado))
            End If
        Else
            l_str_filtro = Me.griPrincipal.a_str_filtro
        End If

        ' An empty filter is used when the grid had none.
        If l_str_filtro Is Nothing Then
            l_str_filtro = ""
        End If

        ' Quotes are encoded for the query string. The "'%" and "%'" pairs are replaced first so
        ' the single-quote rule does not split them, so "name like '%ab%'" becomes "name like
        ' alt_491abalt_492".
        imbExportar.OnClientClick = "javascript: window.open('../../forms/general/exportarDatos.aspx?tbl=" & Me.m_str_tabla & "&f=" & l_str_filtro.Replace("'%", "alt_491").Replace("%'", "alt_492").Replace("'", "alt_39") & "','_blank');return false;"

        DirectCast(Page.Master.FindControl("upp_botones"), UpdatePanel).Update()

        l_dtb_tabla = capadatos.samm_datos.rep_opcionReporte.f_dttrep_opcionReportes(l_str_filtro, "1", "count(*) as cuenta", web.f_str_empresaActual("rep_opcionReporte"))

        ' The first query only counts the rows ("count(*) as cuenta"), so the grid can show the
        ' total and the number of pages.
        Call griPrincipal.s_establecerCantidadTotalRegistros(CInt(l_dtb_tabla.Rows(0)("cuenta")))

        ' The column list is the top clause built from the filter and page size, followed by the
        ' grid columns. The company argument is passed only for multi-company tables.
        l_dtb_tabla = capadatos.samm_datos.rep_opcionReporte.f_dttrep_opcionReportes(l_str_filtro, _
                                                                              " fechaModificacion DESC ", _
                                                                              Aplicacion.f_str_topBusquedas(l_str_filtro, griPrincipal.s_obtenerNumeroRegistros) _
                                                                              + web.f_str_columnasGrilla("rep_opcionReporte", _
                                                                                                          False, _
                                                                                                             True), CStr(IIf(Aplicacion.f_bol_tablaMultiempresa("rep_opcionReporte"), web.f_str_empresaActual(), "")))

        ' Storing the filter lets later paging, sorting and argument-less rebinding reuse it.
        griPrincipal.a_str_filtro = l_str_filtro

        Call griPrincipal.s_enlazar(l_dtb_tabla, False)

        ' A single result is selected unless the form is creating a new record, so a blank new
        ' form is not replaced by the match.
        If l_dtb_tabla.Rows.Count = 1 And Not m_obj_formulario.a_enu_estadoFormulario = enu_estadoFormulario.Nuevo Then
            griPrincipal.a_int_indiceSeleccionado = 0
            s_seleccionarItemGrilla(griPrincipal, New CommandEventArgs("seleccion", l_dtb_tabla.Rows(0)("id")))
        Else
            s_llenarInformacion()
        End If

    End Sub

    ''' <summary>
    ''' Returns to the no-selection state: id 0 on the page, grid and form, the main form tab shown,
    ''' tab links, delete and toolbar disabled, and the grid selection removed. The form state is
    ''' reset only on the first request, so a handler that sets a state before calling this, such as
    ''' duplicate, keeps it.
    ''' </summary>
    Public Sub s_estadoInicial()
        a_int_idRegistroSeleccionado = 0
        griPrincipal.a_int_indiceSeleccionado = -1
        griPrincipal.a_int_valorSeleccionado = 0
        m_obj_formulario.a_int_idRegistroSeleccionado = 0

        If Me.IsPostBack = False Then
            m_obj_formulario.a_enu_estadoFormulario = enu_estadoFormulario.noEditar
        End If

        s_mostrarTab(m_str_tabla)
        Tabs.s_inhabilitarLinks()
        imbEliminar.Enabled = False
        barraHerramientas.a_bln_inhabilitarTodos = True
        barraHerramientas.s_enlazar(False)
        s_removerSeleccionGrilla(griPrincipal)

    End Sub

    ''' <summary>
    ''' The second "|" part of the command is both the resource label used as the title and the name
    ''' of the control "module/name.ascx" that the popup loads. The module is the first three
    ''' characters of the folder segment holding the page: for
    ''' ".../forms/rep/frm_rep_opcionReporte.aspx" the segment "rep/" gives "rep", so labels come
    ''' from "Resources.res_etiquetas_rep".
    ''' </summary>
    Private Sub s_accionBarra(ByVal p_str_comando As String)
        Dim l_res_etiquetas As ResourceManager

        Dim l_str_modulo As String = Request.Url.Segments(Request.Url.Segments.Length - 2).Substring(0, 3)
        l_res_etiquetas = New ResourceManager("Resources.res_etiquetas_" & l_str_modulo, Assembly.Load("App_GlobalResources"))

        popup.a_str_titulo = l_res_etiquetas.GetString(p_str_comando.Split("|"c)(1))
        popup.a_str_control = l_str_modulo & "/" & p_str_comando.Split("|"c)(1) & ".ascx"
        popup.a_bol_visible = True
    End Sub

    ''' <summary>
    ''' Only a confirmed "eliminar" deletes the record; any other non-null accept just refreshes the
    ''' detail panel.
    ''' </summary>
    Protected Sub popup_aceptar(ByVal sender As Object, ByVal e As EventArgs) Handles popupInterno.aceptar
        If Not e Is Nothing Then

            If CType(e, CommandEventArgs).CommandName = "aceptarConfirmar" AndAlso CType(e, CommandEventArgs).CommandArgument = "eliminar" Then
                'Cuando se aceptó una eliminación
                Dim l_str_resultado As String = ""
                ' Deletion marks the record inactive through f_strActivar. A non-empty returned
                ' string is treated as an error message and thrown, which stops the grid refresh.
                Dim l_obj_registro As New capadatos.samm_datos.rep_opcionReporte(web.f_int_usuarioActual())
                l_obj_registro.a_int_id = a_int_idRegistroSeleccionado
                l_obj_registro.a_bol_active = False
                l_str_resultado = l_obj_registro.f_strActivar()
                If l_str_resultado <> "" Then
                    Throw New Exception(l_str_resultado)
                End If

                m_obj_formulario.a_enu_estadoFormulario = enu_estadoFormulario.noEditar

                ' Rebinding with no arguments keeps the grid's filter, and s_estadoInicial then
                ' clears the deleted record's selection.
                s_enlazarGrilla(Nothing, Nothing)
                s_estadoInicial()

            End If

            DirectCast(Page.Master.FindControl("upp_detalle"), UpdatePanel).Update()
        End If

    End Sub

    ''' <summary>
    ''' Handles URL parameters on the first request. "nuevo=1" opens a blank form, and "id"
    ''' preselects a record by filtering the grid to it. "qry" appends a converted filter joined
    ''' with " and ", so id=7 plus a qry gives "id=7 and " followed by the converted text.
    ''' </summary>
    Private Sub s_parametrosURL()
        If Request.QueryString("nuevo") = "1" Then
            imbNuevo_Click(Nothing, Nothing)
        End If

        If Request.QueryString("id") <> "" Then
            a_int_idRegistroSeleccionado = CInt(Request.QueryString("id"))
            griPrincipal.a_int_valorSeleccionado = CInt(Request.QueryString("id"))

            griPrincipal.a_str_filtro = "id=" & a_int_idRegistroSeleccionado
            griPrincipal.a_int_indiceSeleccionado = 0

            s_mostrarTab(m_str_tabla)
        End If

        If Request.QueryString("qry") <> "" Then
            If griPrincipal.a_str_filtro <> "" Then
                griPrincipal.a_str_filtro &= " and "
            End If

            griPrincipal.a_str_filtro &= web.f_str_filtroUrl(Request.QueryString("qry"))

        End If

    End Sub

    ''' <summary>
    ''' The duplicate state is set before s_estadoInicial, which keeps that state on a postback
    ''' while clearing the selected id.
    ''' </summary>
    Protected Sub imbDuplicar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imbDuplicar.Click
        m_obj_formulario.a_enu_estadoFormulario = enu_estadoFormulario.Duplicar

        s_estadoInicial()
        m_obj_formulario.Focus()
        s_llenarInformacion()
    End Sub

End Class
