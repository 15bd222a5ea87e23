Option Explicit On

Imports System.Web
Imports System.Web.UI
Imports samm_controles
Imports samm_logica
Imports System.Web.UI.WebControls

Partial Public Class frm_rep_categoria
    Inherits FormularioASPX
    Implements System.Web.SessionState.IRequiresSessionState
#Region "Auto-Referencias de página (NO MODIFICAR)"
    ''' <summary>
    ''' Holds the MultiView that s_crearViews builds, with one View per configured tab. It is only
    ''' assigned when the tab configuration query returns rows.
    ''' </summary>
    Private m_mvw As MultiView
    ''' <summary>
    ''' Points to the form user control loaded for the View whose control name equals m_str_tabla.
    ''' Most handlers drive it through its a_enu_estadoFormulario state and its selected id.
    ''' </summary>
    Private m_obj_formulario As formularioASCX
    ''' <summary>
    ''' The page file name without ".aspx", set in Page_Init. It serves as the table name, the main
    ''' tab name and the main control file name. For example, the path
    ''' "/forms/rep/rep_categoria.aspx" yields "rep_categoria".
    ''' </summary>
    Private m_str_tabla As String
    ''' <summary>
    ''' Recomputed on every request by s_inicializarBotones from the "eliminar" permission.
    ''' s_seleccionarItemGrilla reads it to decide whether imbEliminar is enabled.
    ''' </summary>
    Private m_bln_puedeEliminar As Boolean
#End Region
    ''' <summary>
    ''' The value is kept in ViewState so it survives postbacks. CInt of a missing entry (Nothing)
    ''' gives 0, so 0 means no record is selected.
    ''' </summary>
    Public Property a_int_idRegistroSeleccionado() As Integer
        Get
            Return CInt(Me.ViewState("a_int_idRegistroSeleccionado"))
        End Get
        Set(ByVal value As Integer)
            Me.ViewState("a_int_idRegistroSeleccionado") = value
        End Set
    End Property
#Region "Eventos de Página"
    ''' <summary>
    ''' Runs after Page_PreInit has chosen the master page. The table name must be known before
    ''' s_inicializarControles, because view creation looks up configuration and control files by
    ''' that name.
    ''' </summary>
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        ' Takes the last "/" segment of the path and cuts it at ".aspx". For example,
        ' ".../rep/rep_categoria.aspx" gives "rep_categoria".
        m_str_tabla = Split(Request.Path.Split("/"c)(Request.Path.Split("/"c).Length - 1), ".aspx")(0)
        ' Must run on every request, postbacks included. The MultiView and its loaded user
        ' controls are created in code, and they have to exist again for their state and events to
        ' be restored.
        s_inicializarControles()
        '>nombre del popup que se debe usar, este debe estar en el master
        popup = popupInterno
    End Sub
    ''' <summary>
    ''' Button permissions are applied on every request. URL parameters, the first grid bind and any
    ''' preselection happen only on the first request.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        s_inicializarBotones()
        If Not Me.IsPostBack Then
            ' Runs before the grid bind. The filter it places on griPrincipal (for example "id=5")
            ' is then used by s_enlazarGrilla, which reads griPrincipal.a_str_filtro when e is
            ' Nothing.
            s_parametrosURL()
            'se llena la grilla
            s_enlazarGrilla(sender, Nothing)
            ' After binding, an id passed in the URL is selected through the normal selection
            ' path. The raw query string value is converted with CInt there, so a non-numeric
            ' value throws.
            If Me.Request.QueryString("id") <> "" Then
                s_seleccionarItemGrilla(Me, New CommandEventArgs("", Me.Request.QueryString("id")))
            End If
        End If
    End Sub
    ''' <summary>
    ''' The toolbar raises CommandEventArgs whose CommandArgument is a pipe-separated string.
    ''' s_accionBarra uses only its second piece.
    ''' </summary>
    Protected Sub barraHerramientas_AccionBarra(ByVal sender As Object, ByVal e As System.EventArgs) Handles barraHerramientas.AccionBarra
        s_accionBarra(CType(e, CommandEventArgs).CommandArgument)
    End Sub

    ''' <summary>
    ''' s_estadoInicial clears the selection first. On a postback it does not change the form state,
    ''' so the check below still sees the state from before the click. In Buscar state the grid is
    ''' filtered with the form's filter; otherwise the form is only switched into Buscar.
    ''' </summary>
    Protected Sub imbBuscar_Click(sender As Object, e As ImageClickEventArgs) Handles imbBuscar.Click
        s_estadoInicial()
        If m_obj_formulario.a_enu_estadoFormulario = enu_estadoFormulario.Buscar Then
            s_enlazarGrilla(sender, New CommandEventArgs("ActualizaGrilla", m_obj_formulario.f_str_obtenerFiltro))
            m_obj_formulario.Focus()
        Else
            'se deja el formulario en modo buscar
            m_obj_formulario.a_enu_estadoFormulario = enu_estadoFormulario.Buscar
            'no hay registro seleccionado
            a_int_idRegistroSeleccionado = 0
            s_llenarInformacion()
        End If
    End Sub
    ''' <summary>
    ''' Also called with Nothing arguments from s_parametrosURL when the URL has nuevo=1. On that
    ''' first request s_estadoInicial sets Buscar, and the assignment below then replaces it with
    ''' Insertar.
    ''' </summary>
    Protected Sub imbNuevo_Click(sender As Object, e As ImageClickEventArgs) Handles imbNuevo.Click

        'se ingresa a Insertar
        s_estadoInicial()
        m_obj_formulario.Focus()
        m_obj_formulario.a_enu_estadoFormulario = enu_estadoFormulario.Insertar
        s_llenarInformacion()
    End Sub
    ''' <summary>
    ''' Duplicar is set before s_estadoInicial. On a postback that state is left untouched, while
    ''' the selected ids on the page, the grid and the form are all reset to 0.
    ''' </summary>
    Protected Sub imbDuplicar_Click(sender As Object, e As ImageClickEventArgs) Handles imbDuplicar.Click
        m_obj_formulario.a_enu_estadoFormulario = enu_estadoFormulario.Duplicar
        s_estadoInicial()
        m_obj_formulario.Focus()
        s_llenarInformacion()

    End Sub
    ''' <summary>
    ''' Does not delete anything itself. It opens the confirmation popup with a pipe-separated
    ''' parameter of the form "eliminar|&lt;message&gt;|rep_categoria|12". The confirmed answer
    ''' returns through popup_aceptar.
    ''' </summary>
    Protected Sub imbEliminar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imbEliminar.Click
        popupInterno.a_str_titulo = Resources.res_controles.eliminar
        popupInterno.a_str_control = ""
        popupInterno.a_bol_mostrarSAMM = True
        popupInterno.a_str_parametro = "eliminar|" & Resources.res_mensajes.confirmarEliminacion & "|" & m_str_tabla & "|" & a_int_idRegistroSeleccionado 'se manda la tabla y el id
        popupInterno.a_bol_visible = True
        ' Refreshes the master's "upp_barra" UpdatePanel so the popup settings are re-rendered in
        ' a partial-page response.
        CType(Page.Master.FindControl("upp_barra"), System.Web.UI.UpdatePanel).Update()
    End Sub
    ''' <summary>
    ''' Flips the layout preference. When web.f_bol_formularioHorizontal reports horizontal, "1" is
    ''' stored, which Page_PreInit maps to the vertical master. Otherwise "0" is stored, which maps
    ''' to the horizontal one.
    ''' </summary>
    Protected Sub imbGirar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imbGirar.Click

        Dim l_coo_disposicionPantalla As HttpCookie

        'se almacena el cookie con el tipo de formulario que será
        Dim l_bln_esHorizontal As Boolean = web.f_bol_formularioHorizontal()

        If l_bln_esHorizontal Then
            l_coo_disposicionPantalla = New HttpCookie("samm_disposicionPantalla", "1")
        Else
            l_coo_disposicionPantalla = New HttpCookie("samm_disposicionPantalla", "0")
        End If

        'se define la fecha de expiración
        l_coo_disposicionPantalla.Expires = Date.Now.AddYears(100)
        ' The cookie is added before the redirect so the browser stores it with the redirect
        ' response. The reload then lets Page_PreInit pick the other master.
        Response.Cookies.Add(l_coo_disposicionPantalla)

        'refresca la pagina
        Response.Redirect(Request.RawUrl)

    End Sub
    ''' <summary>
    ''' MasterPageFile can only be changed in PreInit or earlier. An empty preference or "1" selects
    ''' vertical, and any other value, such as "0", selects horizontal. s_crearViews applies the
    ''' same test to choose between formsH and formsV.
    ''' </summary>
    Protected Sub Page_PreInit(sender As Object, e As EventArgs) _
        Handles Me.PreInit

        If web.f_str_leerPreferencia("samm_disposicionPantalla") <> "" AndAlso web.f_str_leerPreferencia("samm_disposicionPantalla") <> "1" Then
            MasterPageFile = "~/master/master/mas_grillaFormularioHorizontal.master"
        Else
            MasterPageFile = "~/master/master/mas_grillaFormularioVertical.master"
        End If
    End Sub
#End Region
#Region "Eventos Propios"
    '>eventos para captura de lo que se selecciona de la grilla, estos deben estar en el frm para evitar problemas con recursividad infinita a la hora de inicializar
    Protected Sub s_mostrarTab(ByVal sender As Object, ByVal e As EventArgs)
        ' Passes the command argument to the String overload. For example, "rep_categoria"
        ' activates the View "svw_rep_categoria" and rebinds its control.
        s_mostrarTab(CType(e, CommandEventArgs).CommandArgument)
    End Sub
    ''' <summary>
    ''' The common selection path, used by grid clicks, the first page load, saves and single-result
    ''' searches. It stores the id and prepares the toolbar link; for id 12 that is
    ''' "archivos,t=arc&amp;tab=rep_categoria&amp;id=12". It then enables the toolbar, rebinds the
    ''' current tab, refreshes the info panel, enables tab links and sets delete availability.
    ''' </summary>
    Protected Sub s_seleccionarItemGrilla(ByVal sender As Object, ByVal e As EventArgs)
        a_int_idRegistroSeleccionado = CInt(CType(e, CommandEventArgs).CommandArgument)
        '> se habilitan las barras de herramientas
        '>enlazamiento de la barra de herramientas, este debe ser de la aplicacion....
        barraHerramientas.a_str_parametrosLink = "archivos,t=arc&tab=" & m_str_tabla & "&id=" & a_int_idRegistroSeleccionado
        '> para generar todas las funcionalidades de barra de herramientas se debe llamar a al control barra herramientas
        barraHerramientas.a_bln_inhabilitarTodos = False
        ' The active tab is rebound next. Its View ID minus the 4-character "svw_" prefix gives
        ' the control name, for example "svw_rep_categoria" → "rep_categoria", so the tab the user
        ' is on shows the new record.
        barraHerramientas.s_enlazar(True)
        '> para mostrar el respectivo detalle

        s_mostrarTab(Right(m_mvw.Views(m_mvw.ActiveViewIndex).ID, m_mvw.Views(m_mvw.ActiveViewIndex).ID.Length - 4))
        '>informacion
        s_llenarInformacion()
        '> se valida que no este vacio la informacion y no sea el que se desea eliminar
        m_obj_formulario.Focus()
        Tabs.s_habilitarLinks(a_int_idRegistroSeleccionado)
        ' Delete is enabled only when the role has the "eliminar" permission and
        ' Aplicacion.f_bln_registroPorDefecto returns False for the form's uid. A Nothing uid is
        ' passed as "".
        If m_bln_puedeEliminar = True Then
            imbEliminar.Enabled = Not Aplicacion.f_bln_registroPorDefecto(IIf(m_obj_formulario.a_str_uid Is Nothing, "", m_obj_formulario.a_str_uid))
        Else
            imbEliminar.Enabled = False
        End If

    End Sub
    ''' <summary>
    ''' Sorting and paging both reset to the initial state, so no row or record stays selected after
    ''' the rows change.
    ''' </summary>
    Sub s_ordenarGrilla(ByVal sender As Object, ByVal e As EventArgs) Handles griPrincipal.Ordenar
        s_estadoInicial()
    End Sub
    Sub s_paginarGrilla(ByVal sender As Object, ByVal e As EventArgs) Handles griPrincipal.Paginar
        s_estadoInicial()
    End Sub
    ''' <summary>
    ''' Runs on every request from Page_Load. Permissions are loaded for the current role, converted
    ''' with CInt. Every permission key is the page file name, which is the same value as
    ''' m_str_tabla.
    ''' </summary>
    Sub s_inicializarBotones()
        Dim l_obj_seguridad As New Seguridad
        l_obj_seguridad.s_setPermisos(CInt(web.f_str_rolActual))
        m_bln_puedeEliminar = l_obj_seguridad.f_bln_tienePermiso(Split(Request.Path.Split("/"c)(Request.Path.Split("/"c).Length - 1), ".aspx")(0), "eliminar")
        ' This Visible-based value is later overwritten with imbNuevo.Enabled once the company
        ' rules below have run.
        m_obj_formulario.a_bln_puedeCrear = imbNuevo.Visible
        imbImprimir.Enabled = l_obj_seguridad.f_bln_tienePermiso(Split(Request.Path.Split("/"c)(Request.Path.Split("/"c).Length - 1), ".aspx")(0), "imprimir")
        imbExportar.Enabled = l_obj_seguridad.f_bln_tienePermiso(Split(Request.Path.Split("/"c)(Request.Path.Split("/"c).Length - 1), ".aspx")(0), "exportar")
        imbBuscar.Enabled = l_obj_seguridad.f_bln_tienePermiso(Split(Request.Path.Split("/"c)(Request.Path.Split("/"c).Length - 1), ".aspx")(0), "buscar")
        m_obj_formulario.a_bln_puedeBuscar = imbBuscar.Enabled
        ' Set only on the first request, so it relies on ViewState to persist. The client handlers
        ' return false, so these buttons open a window without posting back.
        If Me.IsPostBack = False Then imbImprimir.OnClientClick = "javascript: popup_ventanaNuevo('" & m_str_tabla & "','imp');return false;"

        ' For a leaf company, create and share follow the permissions. Otherwise, when
        ' rep_categoria is a multi-company table, create is disabled and share keeps its previous
        ' state; when it is not, both follow the permissions.
        If web.f_bln_empresaActualEsHoja() Then
            'crear, compartir
            imbNuevo.Enabled = l_obj_seguridad.f_bln_tienePermiso(Split(Request.Path.Split("/"c)(Request.Path.Split("/"c).Length - 1), ".aspx")(0), "crear")
            imbCompartir.Enabled = l_obj_seguridad.f_bln_tienePermiso(Split(Request.Path.Split("/"c)(Request.Path.Split("/"c).Length - 1), ".aspx")(0), "compartir")
        Else
            If Aplicacion.f_bol_tablaMultiempresa("rep_categoria") Then
                imbNuevo.Enabled = False
            Else
                imbNuevo.Enabled = l_obj_seguridad.f_bln_tienePermiso(Split(Request.Path.Split("/"c)(Request.Path.Split("/"c).Length - 1), ".aspx")(0), "crear")
                imbCompartir.Enabled = l_obj_seguridad.f_bln_tienePermiso(Split(Request.Path.Split("/"c)(Request.Path.Split("/"c).Length - 1), ".aspx")(0), "compartir")
            End If
        End If

        imbDuplicar.ToolTip = web.f_str_textoDesdeArchivoRecurso("res_controles", "duplicar")
        imbDuplicar.Enabled = l_obj_seguridad.f_bln_tienePermiso(Split(Request.Path.Split("/"c)(Request.Path.Split("/"c).Length - 1), ".aspx")(0), "duplicar")
        ' The form's create flag follows the final enabled state of imbNuevo, including the
        ' multi-company rule above.
        m_obj_formulario.a_bln_puedeCrear = imbNuevo.Enabled
        imbCompartir.OnClientClick = "javascript: popup_ventanaNuevo('" & m_str_tabla & "','com');return false;"
        m_obj_formulario.a_bln_puedeEditar = l_obj_seguridad.f_bln_tienePermiso(Split(Request.Path.Split("/"c)(Request.Path.Split("/"c).Length - 1), ".aspx")(0), "editar")
        ' The icon shows the layout the button switches to: a horizontal form shows the vertical
        ' icon, and a vertical form shows the horizontal one.
        If web.f_bol_formularioHorizontal Then
            imbGirar.ImageUrl = "~/images/botones/girarV.gif"
        Else
            imbGirar.ImageUrl = "~/images/botones/girarH.gif"
        End If
        'se muestra la ayuda
        imbAyuda.OnClientClick = "window.open('" & web.f_str_sitioWeb() & "/ayuda/indice/ayuda.aspx?frm=" & Request.Path.Split("/"c)(Request.Path.Split("/"c).Length - 1).Split("?"c)(0) & " ','_blank','');return false;"
        ' Like the print and share buttons, the columns button passes the table name and a mode
        ' code to popup_ventanaNuevo.
        imbColumnas.OnClientClick = "javascript: popup_ventanaNuevo('" & m_str_tabla & "','col');return false;"

    End Sub
    ''' <summary>
    ''' The order matters. s_crearViews loads the form control and sets m_obj_formulario before the
    ''' info panel is filled and the MultiView is placed in the master's "cph_general". Tabs and
    ''' toolbar are bound after that, and on the first request everything is put in its initial
    ''' search state.
    ''' </summary>
    Sub s_inicializarControles()
        'se construyen los tabs
        'se construyen los multiview
        s_crearViews()
        ' ViewState has not been restored yet during Init, so a_int_idRegistroSeleccionado reads 0
        ' here, even on postbacks.
        s_llenarInformacion()
        Me.Master.FindControl("form1").FindControl("cph_general").Controls.Add(m_mvw)
        'se enlazan los controles
        Tabs.s_enlazar()
        barraHerramientas.s_enlazar(False)
        If Me.IsPostBack = False Then s_estadoInicial()
    End Sub
    ''' <summary>
    ''' Builds the info table for the selected id and passes it as plain HTML to infPrincipal,
    ''' together with the table name and id. It is called after each selection or state change so
    ''' the panel follows the selected record.
    ''' </summary>
    Sub s_llenarInformacion()
        infPrincipal.a_str_textoHtml = web.f_str_controlToHtmlPlano(f_tbl_Informacion, False)
        infPrincipal.a_str_tabla = Me.m_str_tabla
        infPrincipal.a_int_id = a_int_idRegistroSeleccionado
        infPrincipal.s_eligeTabla()
    End Sub
#End Region
#Region "Metodos Generador (NO MODIFICAR)"
    ''' <summary>
    ''' Loads the record through the rep_categoria constructor with the selected id and the current
    ''' user. It returns a one-row, one-cell table with a label, a line break and the value for the
    ''' category, then for the category code.
    ''' </summary>
    Function f_tbl_Informacion() As Table
        Dim l_tbl_rep_categoriaInfo As New Table
        Dim l_tcl_columna As TableCell
        Dim l_tlr_fila As New TableRow
        Dim l_ltr_control, l_ltr_etiqueta As Label
        Dim l_obj_rep_categoria As capadatos.samm_datos.rep_categoria
        l_tcl_columna = New TableCell
        l_obj_rep_categoria = New capadatos.samm_datos.rep_categoria(a_int_idRegistroSeleccionado, web.f_int_usuarioActual)
        With l_obj_rep_categoria
            l_tcl_columna.Controls.Add(New LiteralControl("<br/>"))
            l_ltr_control = New Label
            l_ltr_etiqueta = New Label
            l_ltr_control.CssClass = "lbl_textoInformacion"
            l_ltr_etiqueta.CssClass = "lbl_etiquetaInformacion"
            l_ltr_etiqueta.Text = Resources.res_metadata.rep_categoria_categoria & ": "
            l_ltr_control.Text = .a_str_categoria
            l_tcl_columna.Controls.Add(l_ltr_etiqueta)
            l_tcl_columna.Controls.Add(New LiteralControl("<br/>"))
            l_tcl_columna.Controls.Add(l_ltr_control)
            l_tcl_columna.Controls.Add(New LiteralControl("<br/>"))
            l_ltr_control = New Label
            l_ltr_etiqueta = New Label
            l_ltr_control.CssClass = "lbl_textoInformacion"
            l_ltr_etiqueta.CssClass = "lbl_etiquetaInformacion"
            l_ltr_etiqueta.Text = Resources.res_metadata.rep_categoria_categoria_codigo & ": "
            l_ltr_control.Text = .a_str_categoria_codigo
            l_tcl_columna.Controls.Add(l_ltr_etiqueta)
            l_tcl_columna.Controls.Add(New LiteralControl("<br/>"))
            l_tcl_columna.Controls.Add(l_ltr_control)
        End With
        l_tlr_fila.Controls.Add(l_tcl_columna)
        l_tbl_rep_categoriaInfo.Controls.Add(l_tlr_fila)
        Return l_tbl_rep_categoriaInfo
    End Function
    ''' <summary>
    ''' Activates "svw_" + name and finds the control whose ID is that name; s_crearViews assigns
    ''' matching IDs. It then calls the control's s_enlazar method by reflection with the current
    ''' id, so any tab control works without a shared base type.
    ''' </summary>
    Protected Sub s_mostrarTab(ByVal p_str_nombreControl As String)
        Dim l_obj_metodos As System.Reflection.MethodInfo
        'se recibe el nombre del control que debe quedar como principal
        m_mvw.SetActiveView(m_mvw.FindControl("svw_" & p_str_nombreControl))
        Dim l_obj_ctl As Object = m_mvw.Controls(m_mvw.ActiveViewIndex).FindControl(p_str_nombreControl)
        ' Exceptions thrown inside a method called by Invoke arrive wrapped in a
        ' TargetInvocationException. The catch unwraps InnerException so the message shows the
        ' control's own error.
        l_obj_metodos = l_obj_ctl.GetType.GetMethod("s_enlazar")
        Try
            l_obj_metodos.Invoke(l_obj_ctl, New Object() {a_int_idRegistroSeleccionado})
        Catch ex As Exception
            Throw New Exception("Error no controlado: " & If(ex.InnerException, ex).Message, If(ex.InnerException, ex))
        End Try
    End Sub
    Sub s_crearViews()
        Dim l_dtt_detallesCarga As DataTable
        Dim l_ctl_control As Control
        Dim l_str_archivo As String
        Dim l_mvw_multi As View
        Dim l_img_sombra As Image
        Dim l_tbl_tabla As Table
        Dim l_tlc_celda As TableCell
        Dim l_tlr_fila As TableRow
        Dim l_dtr_fila As DataRow
        Dim l_int_idtab As Integer
        '> busca el tab para agregarlo
        l_dtt_detallesCarga = capadatos.samm_datos.gui_funcionalidad.f_dttgui_funcionalidades("id_tipofuncionalidad=" & capadatos.GUI.enu_gui_tipoRegistro.TabForm & " and nombreControl='" & m_str_tabla.Replace("'", "''") & "'", "", "", "")
        ' The first query finds the TabForm entry whose control name is m_str_tabla, with quotes
        ' doubled. With no match, no MultiView is built. Otherwise its id selects the Tab rows,
        ' ordered by "orden", and each row becomes one View.
        If l_dtt_detallesCarga.Rows.Count > 0 Then
            l_int_idtab = CInt(l_dtt_detallesCarga.Rows(0).Item("id"))
            l_dtt_detallesCarga = capadatos.samm_datos.gui_funcionalidad.f_dttgui_funcionalidades("id_tipofuncionalidad=" & capadatos.GUI.enu_gui_tipoRegistro.Tab & " and id_funcionalidad=" & l_int_idtab, "orden", "", "")
            'se agrega el primer view obligado que tiene la info de él
            'se existen más detalles, se crean los otros views
            m_mvw = New MultiView
            'se recorre el dt de configuración
            For Each l_dtr_fila In l_dtt_detallesCarga.Rows
                'se crea el view
                l_mvw_multi = New View
                ' Each View holds a full-width table. One cell spanning three columns holds the
                ' control, and a footer row has a left image, a middle cell and a right image.
                l_mvw_multi.ID = "svw_" & l_dtr_fila.Item("nombreControl")
                l_tbl_tabla = New Table
                l_tbl_tabla.CellPadding = 0
                l_tbl_tabla.CellSpacing = 0
                l_tbl_tabla.Width = New Unit(100, UnitType.Percentage)
                l_tlr_fila = New TableRow

                l_tlc_celda = New TableCell
                l_tlc_celda.ColumnSpan = 3
                l_tlc_celda.CssClass = "tbl_marcoFormulario"
                'se carga el ascx y se pone en el mvw
                If l_dtr_fila.Item("nombreControl") <> m_str_tabla Then
                    l_str_archivo = l_dtr_fila.Item("nombreControl")
                    ' Tabs other than the main one load their control from controles/rep using the
                    ' configured control name.
                    l_ctl_control = LoadControl("../../controles/rep/" & l_str_archivo & ".ascx")
                Else
                    l_str_archivo = m_str_tabla

                    ' Uses the same preference test as Page_PreInit, so the form control's layout
                    ' matches the chosen master.
                    If web.f_str_leerPreferencia("samm_disposicionPantalla") <> "" AndAlso web.f_str_leerPreferencia("samm_disposicionPantalla") <> "1" Then
                        l_ctl_control = LoadControl("../../controles/formsH/" & l_str_archivo & ".ascx")
                    Else
                        l_ctl_control = LoadControl("../../controles/formsV/" & l_str_archivo & ".ascx")
                    End If

                    ' The main tab's control becomes m_obj_formulario. Its ActualizaGrilla event
                    ' is wired to s_enlazarGrilla on every request because the control is
                    ' recreated each time.
                    m_obj_formulario = CType(l_ctl_control, formularioASCX)
                    '> se le agrega el respectivo evento para el ascx
                    AddHandler CType(l_ctl_control, formularioASCX).ActualizaGrilla, AddressOf s_enlazarGrilla
                End If
                ' The ID equals the file name so s_mostrarTab can find the control by the tab
                ' name.
                l_ctl_control.ID = l_str_archivo
                l_tlc_celda.Controls.Add(l_ctl_control)
                l_tlr_fila.Controls.Add(l_tlc_celda)
                l_tbl_tabla.Controls.Add(l_tlr_fila)
                '>pie formulario
                l_tlr_fila = New TableRow
                l_tlc_celda = New TableCell

                l_img_sombra = New Image
                l_img_sombra.ImageUrl = "../../images/interfaz/pieFormIzq.png"
                l_tlc_celda.Controls.Add(l_img_sombra)
                l_tlc_celda.HorizontalAlign = HorizontalAlign.Left
                l_tlc_celda.Width = New Unit(8, UnitType.Pixel)
                l_tlr_fila.Controls.Add(l_tlc_celda)

                l_tlc_celda = New TableCell
                l_tlc_celda.CssClass = "td_pieFormulario"
                l_tlr_fila.Controls.Add(l_tlc_celda)

                l_tlc_celda = New TableCell
                l_img_sombra = New Image
                l_img_sombra.ImageUrl = "../../images/interfaz/pieFormDer.png"
                l_tlc_celda.Controls.Add(l_img_sombra)
                l_tlc_celda.HorizontalAlign = HorizontalAlign.Right
                l_tlc_celda.Width = New Unit(8, UnitType.Pixel)
                l_tlr_fila.Controls.Add(l_tlc_celda)
                l_tbl_tabla.Controls.Add(l_tlr_fila)

                l_mvw_multi.Controls.Add(l_tbl_tabla)
                m_mvw.Views.Add(l_mvw_multi)

            Next
            'se necesita inicializar el multiview
            m_mvw.ActiveViewIndex = 0
            ' A fixed ID keeps the MultiView's control tree and IDs the same across requests.
            m_mvw.ID = "mvw_secciones"
        End If
    End Sub
    '> metodos para cargar procesos de negocio
    Sub s_enlazarGrilla(ByVal sender As Object, ByVal e As EventArgs)
        ' Picks the filter, rebuilds the export link, counts and loads the rows, binds the grid,
        ' then either auto-selects a single row or refreshes the info panel.
        Dim l_dtt_lista As DataTable
        Dim l_str_filtro As String = ""
        ' "ActualizaGrilla" uses the filter sent by the form. "GuardarRegistro" keeps the grid
        ' filter, resets the index to 0 when sorting is by fechaModificacion or unset, and selects
        ' the saved id. Other command names leave the filter "", and no arguments keep the grid's
        ' filter.
        If e IsNot Nothing AndAlso TypeOf e Is CommandEventArgs Then
            'si proviene de un buscado desde el formulario
            If CType(e, CommandEventArgs).CommandName.ToLower = "actualizagrilla" Then
                l_str_filtro = CType(e, CommandEventArgs).CommandArgument
            ElseIf CType(e, CommandEventArgs).CommandName.ToLower = "guardarregistro" Then
                l_str_filtro = griPrincipal.a_str_filtro
                If Me.Session("columna_Ordenar") = "fechaModificacion" Or Me.Session("columna_Ordenar") = Nothing Then
                    griPrincipal.a_int_indiceSeleccionado = 0
                End If
                griPrincipal.a_int_valorSeleccionado = m_obj_formulario.a_int_idRegistroSeleccionado
                s_seleccionarItemGrilla(Me, New CommandEventArgs("", m_obj_formulario.a_int_idRegistroSeleccionado))
            End If
        Else
            ' si proviene de un evento del botón buscar, se envía el nombre de columna únicamente
            l_str_filtro = griPrincipal.a_str_filtro
        End If
        ' se pone el valor en vacio, para que la conversion a string no genere cadena vacia
        If l_str_filtro Is Nothing Then l_str_filtro = ""
        ' Quote patterns are replaced before the filter goes into the URL. The two-character
        ' patterns go first so their quotes are not taken by the lone-quote rule. For example,
        ' "nombre like '%a%'" becomes "nombre like alt_491aalt_492".
        imbExportar.OnClientClick = "javascript: window.open('../../forms/general/exportarDatos.aspx?tbl=" & m_str_tabla & "&f=" & l_str_filtro.Replace("'%", "alt_491").Replace("%'", "alt_492").Replace("'", "alt_39") & "','_blank');return false;"
        ' The "upp_botones" UpdatePanel is refreshed so the new export link reaches the browser in
        ' a partial postback.
        CType(Page.Master.FindControl("upp_botones"), System.Web.UI.UpdatePanel).Update()
        ' The first query returns only "count(*) as cuenta" to set the grid total. The second
        ' loads the rows newest first, with a company filter only when the table is multi-company.
        l_dtt_lista = capadatos.samm_datos.rep_categoria.f_dttrep_categorias(l_str_filtro, "1", "count(*) as cuenta", web.f_str_empresaActual("rep_categoria"))
        griPrincipal.s_establecerCantidadTotalRegistros(CInt(l_dtt_lista.Rows(0).Item("cuenta")))
        l_dtt_lista = capadatos.samm_datos.rep_categoria.f_dttrep_categorias(l_str_filtro, " fechaModificacion DESC ", Aplicacion.f_str_topBusquedas(l_str_filtro, griPrincipal.s_obtenerNumeroRegistros()) & web.f_str_columnasGrilla("rep_categoria", False, True, False),
                                                              IIf(Aplicacion.f_bol_tablaMultiempresa("rep_categoria"), web.f_str_empresaActual(), ""))

        griPrincipal.a_str_filtro = l_str_filtro
        griPrincipal.s_enlazar(l_dtt_lista, False)
        ' When exactly one row comes back and the form is not inserting, that row is selected
        ' automatically.
        If l_dtt_lista.Rows.Count() = 1 And Not m_obj_formulario.a_enu_estadoFormulario = enu_estadoFormulario.Insertar Then
            griPrincipal.a_int_indiceSeleccionado = 0
            s_seleccionarItemGrilla(griPrincipal, New CommandEventArgs("seleccion", l_dtt_lista.Rows(0).Item("id")))
        Else
            s_llenarInformacion()
        End If

    End Sub
    ''' <summary>
    ''' Clears every selected id and selects no grid row. The form is set to Buscar only on the
    ''' first request. The main tab is rebound with id 0, tab links are disabled, and the toolbar
    ''' and delete button are disabled.
    ''' </summary>
    Sub s_estadoInicial()
        '>se inicializan las variables
        a_int_idRegistroSeleccionado = 0
        griPrincipal.a_int_indiceSeleccionado = -1
        griPrincipal.a_int_valorSeleccionado = 0
        m_obj_formulario.a_int_idRegistroSeleccionado = 0
        If Me.IsPostBack = False Then m_obj_formulario.a_enu_estadoFormulario = enu_estadoFormulario.Buscar
        'se inicializan todos los controles genericos que se manejan de la grilla
        s_mostrarTab(m_str_tabla)
        Tabs.s_inhabilitarLinks()
        '>se acomoda la barra de herramientas
        barraHerramientas.a_bln_inhabilitarTodos = True
        barraHerramientas.s_enlazar(False)
        '> miracuales estan habilitadas
        imbEliminar.Enabled = False
        s_removerSeleccionGrilla(griPrincipal)

    End Sub
#End Region
#Region "Accion Barra de Herramientas"
    ''' <summary>
    ''' The module is the first 3 characters of the second-to-last URL segment;
    ''' "/forms/rep/rep_categoria.aspx" gives "rep". For the command "a|detalle", the title comes
    ''' from key "detalle" in Resources.res_etiquetas_rep, and the popup loads "rep/detalle.ascx".
    ''' </summary>
    Private Sub s_accionBarra(ByVal p_str_comando As String)
        Dim l_str_modulo As String
        Dim l_obj_recursos As System.Resources.ResourceManager
        l_str_modulo = Request.Url.Segments(Request.Url.Segments.Length - 2).Substring(0, 3)
        l_obj_recursos = New System.Resources.ResourceManager("Resources.res_etiquetas_" & l_str_modulo, System.Reflection.Assembly.Load("App_GlobalResources"))
        popup.a_str_titulo = l_obj_recursos.GetString(p_str_comando.Split("|"c)(1))
        popup.a_str_control = l_str_modulo & "/" & p_str_comando.Split("|"c)(1) & ".ascx"
        popup.a_bol_visible = True
    End Sub
    ''' <summary>
    ''' Acts only on "aceptarConfirmar" with argument "eliminar". The record is deactivated rather
    ''' than removed, and any non-empty result string is thrown as an error. The grid is then
    ''' rebound with its current filter and reset to its initial state, clearing any auto-selection.
    ''' </summary>
    Protected Sub popup_aceptar(ByVal sender As Object, ByVal e As EventArgs) Handles popupInterno.aceptar
        Dim l_str_resultado As String
        If e Is Nothing Then Exit Sub
        If CType(e, CommandEventArgs).CommandName = "aceptarConfirmar" Then
            If CType(e, CommandEventArgs).CommandArgument = "eliminar" Then
                Dim l_obj_registro As capadatos.samm_datos.rep_categoria
                l_str_resultado = ""
                l_obj_registro = New capadatos.samm_datos.rep_categoria(web.f_int_usuarioActual)
                l_obj_registro.a_int_id = a_int_idRegistroSeleccionado
                l_obj_registro.a_bol_active = False
                l_str_resultado = l_obj_registro.f_strActivar(Nothing)
                If l_str_resultado <> "" Then
                    Throw New Exception(l_str_resultado)
                End If

                m_obj_formulario.a_enu_estadoFormulario = enu_estadoFormulario.Buscar
                s_enlazarGrilla(Nothing, Nothing)
                s_estadoInicial()

            End If
        End If
        ' Runs for any non-Nothing event, so the detail panel is re-rendered even when the command
        ' is not a deletion.
        CType(Page.Master.FindControl("upp_detalle"), System.Web.UI.UpdatePanel).Update()
    End Sub
    ''' <summary>
    ''' nuevo=1 opens insert mode. An id preselects that record, filters the grid to "id=&lt;n&gt;"
    ''' and binds the main tab; CInt keeps that filter numeric. qry is converted by
    ''' web.f_str_filtroUrl and joined with " and ", for example "id=7 and &lt;converted qry&gt;".
    ''' </summary>
    Private Sub s_parametrosURL()

        If Me.Request.QueryString("nuevo") = "1" Then
            imbNuevo_Click(Nothing, Nothing)
        End If
        If Me.Request.QueryString("id") <> "" Then
            a_int_idRegistroSeleccionado = CInt(Me.Request.QueryString("id"))
            griPrincipal.a_int_valorSeleccionado = CInt(Me.Request.QueryString("id"))
            griPrincipal.a_str_filtro = "id=" & CInt(Me.Request.QueryString("id"))
            griPrincipal.a_int_indiceSeleccionado = 0
            s_mostrarTab(m_str_tabla)

        End If

        If Me.Request.QueryString("qry") <> "" Then
            If griPrincipal.a_str_filtro <> "" Then
                griPrincipal.a_str_filtro &= " and "
            End If
            griPrincipal.a_str_filtro &= web.f_str_filtroUrl(Me.Request.QueryString("qry"))
        End If
    End Sub
#End Region

End Class
