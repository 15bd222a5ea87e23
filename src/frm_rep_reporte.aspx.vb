Imports samm_logica
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Resources
Imports System.Reflection
Imports Resources
Imports capadatos.samm_datos

#Region "web"
Partial Class frm_rep_reporte
    Inherits FormularioASPX
    Implements System.Web.SessionState.IRequiresSessionState

#Region "Variables"
    'multiview utilizado para mostrar las secciones del formulario
    Private m_mvw As MultiView

    'control con el formulario ASCX
    Private m_obj_formulario As formularioASCX

    'nombre de la tabla o registro tratado en el formulario
    Private m_str_tabla As String

    'indica el acceso que tiene el usuario actual para eliminar un registro
    Private m_bln_puedeEliminar As Boolean
#End Region

#Region "Variables de Estado"
    Public Property a_int_idRegistroSeleccionado() As Integer
        Get
            Return CInt(Me.ViewState("a_int_idRegistroSeleccionado"))
        End Get
        Set(ByVal value As Integer)
            Me.ViewState("a_int_idRegistroSeleccionado") = value
        End Set
    End Property
#End Region

#Region "Principales"

#Region "Carga Inicial"
    ''' <summary>
    ''' Se manejan las variables globales del contexto de la página y se inicializan algunos controles.
    ''' </summary>
    ''' <param name="sender">Objeto que disparó el evento e</param>
    ''' <param name="e">Evento disparado</param>
    ''' <remarks>En esta primera etapa se inicializan los controles que definen la estructura de la pagina</remarks>
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        'se inicializa el control
        m_str_tabla = Split(Split(Request.Path, "/")(Request.Path.Split("/").Length - 1), ".aspx")(0)
        s_inicializarControles()
        popup = popupInterno
    End Sub

    Protected Sub Page_PreInit(ByVal sender As Object, ByVal e As EventArgs) Handles Me.PreInit
        If web.f_str_leerPreferencia("samm_disposicionPantalla") <> "" AndAlso web.f_str_leerPreferencia("samm_disposicionPantalla") <> "1" Then
            MasterPageFile = "~/master/master/mas_grillaFormularioHorizontal.master"
        Else
            MasterPageFile = "~/master/master/mas_grillaFormularioVertical.master"
        End If
    End Sub

    ''' <summary>
    ''' Carga el formulario y enlaza la grilla principal. Sincroniza el estado del formulario con la 
    ''' grilla de acuerdo a la orden del usuario
    ''' </summary>
    ''' <param name="sender">Control que desencadeno el evento de carga de la pagina</param>
    ''' <param name="e">Informacion adicional del evento</param>
    ''' <remarks></remarks>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        s_inicializarBotones()
        If Not Me.IsPostBack Then
            s_parametrosURL()
            s_enlazarGrilla(sender, Nothing)
            If Request.QueryString("id") <> "" Then
                s_seleccionarItemGrilla(Me, New System.Web.UI.WebControls.CommandEventArgs("", Request.QueryString("id")))
            End If
        End If
    End Sub

#End Region

#Region "Eventos"

    ''' <summary>
    ''' Acción que se realiza cuando se hace click sobre cualquier elemento de la barra de herramientas
    ''' </summary>
    ''' <param name="sender">Control que invoco el evento</param>
    ''' <param name="e">Informacion adicional del evento</param>
    ''' <remarks></remarks>
    Protected Sub barraHerramientas_AccionBarra(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles barraHerramientas.AccionBarra
        s_accionBarra(CType(e, CommandEventArgs).CommandArgument)
    End Sub

#Region "Grilla"

    ''' <summary>
    ''' Manejador del evento que se desencadena al hacer click en el boton de busqueda
    ''' </summary>
    ''' <param name="sender">Control que provoco la ejecucion del metodo</param>
    ''' <param name="e">Informacion adicional del evento</param>
    ''' <remarks></remarks>
    Protected Sub imbBuscar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) _
    Handles imbBuscar.Click
        'se establece como estado inicial para la transaccion
        s_estadoInicial()
        'si el formulario esta en modo busqueda se busca, sino lo switchea a este 
        If m_obj_formulario.a_enu_estadoFormulario = enu_estadoFormulario.BUSCAR Then
            s_enlazarGrilla(sender, New System.Web.UI.WebControls.CommandEventArgs("ActualizaGrilla", _
                                                                          m_obj_formulario.f_str_obtenerFiltro()))
            m_obj_formulario.Focus()
        Else
            m_obj_formulario.a_enu_estadoFormulario = enu_estadoFormulario.BUSCAR
            'se reinicia en cero la variable de estado
            a_int_idRegistroSeleccionado = 0
            s_llenarInformacion()
        End If

    End Sub

    ''' <summary>
    ''' Manejador del evento que se desencadena al hacer click en el boton de nuevo 
    ''' </summary>
    ''' <param name="sender">Control que provoco la ejecucion del metodo</param>
    ''' <param name="e">Informacion adicional del evento</param>
    ''' <remarks></remarks>
    Protected Sub imbNuevo_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles _
    imbNuevo.Click
        'se establece como estado inicial para la transaccion
        s_estadoInicial()
        m_obj_formulario.Focus()
        m_obj_formulario.a_enu_estadoFormulario = enu_estadoFormulario.NUEVO
        s_llenarInformacion()
    End Sub

    ''' <summary>
    ''' Manejador del evento que se desencadena al hacer click en el boton eliminar. Invoca al popup 
    ''' para confirmar la eliminacion del registro
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub imbEliminar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) _
    Handles imbEliminar.Click
        popupInterno.a_str_titulo = res_controles.eliminar
        popupInterno.a_str_control = ""
        popupInterno.a_bol_mostrarSAMM = True
        popupInterno.a_str_parametro = "eliminar|" & res_mensajes.confirmarEliminacion & "|" & m_str_tabla & "|" & _
                                       a_int_idRegistroSeleccionado

        popupInterno.a_bol_visible = True

        DirectCast(Page.Master.FindControl("upp_barra"), UpdatePanel).Update()
    End Sub

    Protected Sub imbGirar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) _
    Handles imbGirar.Click
        Dim bln_formularioHorizontal As Boolean = web.f_bol_formularioHorizontal()
        Dim cki_cookie As HttpCookie
        'se almacena en una cookie el tipo de disposicion del formulario
        If bln_formularioHorizontal Then
            cki_cookie = New HttpCookie("samm_disposicionPantalla", "1")
        Else
            cki_cookie = New HttpCookie("samm_disposicionPantalla", "0")
        End If
        cki_cookie.Expires = Date.Now.AddYears(100)
        Response.Cookies.Add(cki_cookie)
        Me.Response.Redirect(Me.Request.RawUrl)
    End Sub

#End Region

#Region "Menú Principal"
    ''' <summary>
    ''' Invoca al método s_mostrarTab con el nombre del componente 
    ''' </summary>
    ''' <param name="sender">Control que provoco la ejecución del método</param>
    ''' <param name="e">Información adicional del evento</param>
    ''' <remarks></remarks>
    Protected Sub s_mostrarTab(ByVal sender As Object, ByVal e As System.EventArgs)
        s_mostrarTab(CType(e, System.Web.UI.WebControls.CommandEventArgs).CommandArgument)
    End Sub
#End Region

#Region "SubFormularios"

    ''' <summary>
    ''' Manejador del evento que se desencadena al seleccionar un registro de la grilla principal, enlaza los datos del formulario al igual que
    ''' los menu y los controles tab.
    ''' </summary>
    ''' <param name="sender">Control que provoco la ejecucion del metodo</param>
    ''' <param name="e">Informacion adicional del evento</param>
    ''' <remarks></remarks>
    Protected Sub s_seleccionarItemGrilla(ByVal sender As Object, ByVal e As System.EventArgs)
        a_int_idRegistroSeleccionado = CType(e, CommandEventArgs).CommandArgument
        'se reinicia la actual
        s_mostrarTab(Strings.Right(m_mvw.Views.Item(m_mvw.ActiveViewIndex).ID, _
                                   m_mvw.Views.Item(m_mvw.ActiveViewIndex).ID.Length - 4))
        'se enlazan los datos del formulario activo
        s_llenarInformacion()
        m_obj_formulario.Focus()
        'se actualizan los tabHeader del menu secundario para que dependiendo de 
        'si existe registros relacionados de cada funcionalidad en la base de datos o no 
        'se habilite o no el link del control tab
        Tabs.s_habilitarLinks(a_int_idRegistroSeleccionado)
        If m_bln_puedeEliminar Then
            imbEliminar.Enabled = Not Aplicacion.f_bln_registroPorDefecto(IIf(m_obj_formulario.a_str_uid Is Nothing, "", m_obj_formulario.a_str_uid))
        Else
            imbEliminar.Enabled = False
        End If
        barraHerramientas.a_str_parametrosLink = "archivos,t=arc&tab=" & m_str_tabla & "&id=" & _
                                                 Me.a_int_idRegistroSeleccionado & _
                                                 "|rdlReporte,t=rdlReporte&id=" & Me.a_int_idRegistroSeleccionado
        barraHerramientas.a_bln_inhabilitarTodos = False
        barraHerramientas.s_enlazar(True)
    End Sub

    ''' <summary>
    ''' Manejador del evento que se desencadena cuando se ordena la grilla
    ''' </summary>
    ''' <param name="sender">Control que provoco la ejecucion del metodo</param>
    ''' <param name="e">Informacion adicional del evento</param>
    ''' <remarks></remarks>
    Public Sub s_ordenarGrilla(ByVal sender As Object, ByVal e As System.EventArgs) Handles griPrincipal.Ordenar
        'se establece como estado inicial para la transaccion
        s_estadoInicial()
    End Sub

    ''' <summary>
    ''' Manejador del evento que se desencadena cuando se pagina la grilla
    ''' </summary>
    ''' <param name="sender">Control que provoco la ejecucion del metodo</param>
    ''' <param name="e">Informacion adicional del evento</param>
    ''' <remarks></remarks>
    Public Sub s_paginarGrilla(ByVal sender As Object, ByVal e As System.EventArgs) Handles griPrincipal.Paginar
        'se establece como estado inicial para la transaccion
        s_estadoInicial()
    End Sub

#End Region

    ''' <summary>
    ''' Manejador del evento que se desencadena al hacer click en el boton duplicar 
    ''' </summary>
    ''' <param name="sender">Control que provoco la ejecucion del metodo</param>
    ''' <param name="e">Informacion adicional del evento</param>
    ''' <remarks></remarks>
    Protected Sub imbDuplicar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) _
    Handles imbDuplicar.Click
        m_obj_formulario.a_enu_estadoFormulario = enu_estadoFormulario.DUPLICAR
        'se establece como estado inicial para la transaccion
        s_estadoInicial()
        m_obj_formulario.Focus()
        s_llenarInformacion()

    End Sub

#End Region

#End Region

#Region "Funciones sobre controles"

#Region "Carga"

    ''' <summary>
    ''' Inicializa Imhagebuttons y les deja enabled True o False. 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub s_inicializarBotones()
        Dim seg_permiso As New Seguridad()

        seg_permiso.s_setPermisos(CType(web.f_str_rolActual(), Integer))

        m_bln_puedeEliminar = seg_permiso.f_bln_tienePermiso(Split(Split(Request.Path, "/")(Request.Path.Split("/").Length - 1), ".aspx")(0), "eliminar")

        'estados de retorno transparente
        m_obj_formulario.a_bln_puedeCrear = imbNuevo.Visible
        imbImprimir.Enabled = seg_permiso.f_bln_tienePermiso(Split(Split(Request.Path, "/")(Request.Path.Split("/").Length - 1), ".aspx")(0), "imprimir")
        imbExportar.Enabled = seg_permiso.f_bln_tienePermiso(Split(Split(Request.Path, "/")(Request.Path.Split("/").Length - 1), ".aspx")(0), "exportar")
        imbBuscar.Enabled = seg_permiso.f_bln_tienePermiso(Split(Split(Request.Path, "/")(Request.Path.Split("/").Length - 1), ".aspx")(0), "buscar")

        m_obj_formulario.a_bln_puedeBuscar = imbBuscar.Enabled

        If Not Me.IsPostBack Then imbImprimir.OnClientClick = "javascript: popup_ventanaNuevo('" & m_str_tabla & "','imp');return false;"
        If web.f_bln_empresaActualEsHoja() Then
            imbNuevo.Enabled = seg_permiso.f_bln_tienePermiso(Split(Split(Request.Path, "/")(Request.Path.Split("/").Length - 1), ".aspx")(0), "crear")
            imbCompartir.Enabled = seg_permiso.f_bln_tienePermiso(Split(Split(Request.Path, "/")(Request.Path.Split("/").Length - 1), ".aspx")(0), "compartir")
        Else
            If Aplicacion.f_bol_tablaMultiempresa("rep_reporte") Then
                imbNuevo.Enabled = False
            Else
                imbNuevo.Enabled = seg_permiso.f_bln_tienePermiso(Split(Split(Request.Path, "/")(Request.Path.Split("/").Length - 1), ".aspx")(0), "crear")
                imbCompartir.Enabled = seg_permiso.f_bln_tienePermiso(Split(Split(Request.Path, "/")(Request.Path.Split("/").Length - 1), ".aspx")(0), "compartir")
            End If
        End If
        'se carga el texto del tooltip de duplicar, ya que este campo en la base de datos es copiar
        imbDuplicar.ToolTip = web.f_str_textoDesdeArchivoRecurso("res_controles", "duplicar")
        imbDuplicar.Enabled = seg_permiso.f_bln_tienePermiso(Split(Split(Request.Path, "/")(Request.Path.Split("/").Length - 1), ".aspx")(0), "duplicar")
        m_obj_formulario.a_bln_puedeCrear = imbNuevo.Enabled

        imbCompartir.OnClientClick = "javascript: popup_ventanaNuevo('" & m_str_tabla & "','com');return false;"
        m_obj_formulario.a_bln_puedeEditar = seg_permiso.f_bln_tienePermiso(Split(Split(Request.Path, "/")(Request.Path.Split("/").Length - 1), ".aspx")(0), "editar")

        If web.f_bol_formularioHorizontal() Then
            imbGirar.ImageUrl = "~/images/botones/girarV.gif"
        Else
            imbGirar.ImageUrl = "~/images/botones/girarH.gif"
        End If
        imbAyuda.OnClientClick = "window.open('" & web.f_str_sitioWeb & "/ayuda/indice/ayuda.aspx?frm=" & _
                                 Split(Split(Request.Path, "/")(Request.Path.Split("/").Length - 1), "?")(0) & _
                                 " ','_blank','');return false;"

        imbColumnas.OnClientClick = "javascript: popup_ventanaNuevo('" & m_str_tabla & "','col');return false;"
    End Sub

    ''' <summary>
    ''' Inicializa los controles basecontrols_ del proyecto enlazando los objetos que 
    ''' interactuan entre si y tiene el comportamiento define su interfaz de usuario
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub s_inicializarControles()

        'se crean las secciones dinámicas del formulario
        s_crearViews()
        'se llenan los datos informativos del formulario
        s_llenarInformacion()
        'se agrega el multiview al formulario con las diferentes secciones, este debe hacerce 
        'instanciando el multiview con el id de este control como se hace a continuacion
        Master.FindControl("form1").FindControl("cph_general").Controls.Add(m_mvw)
        'se enlaza la barra de sub-formularios y/o archivos

        'si es la primera vez que se carga el formulario se dejan las opciones por defecto
        Tabs.s_enlazar()
        barraHerramientas.s_enlazar(False)
        If Not Me.IsPostBack Then
            s_estadoInicial()
        End If
    End Sub

    ''' <summary>
    ''' Define los datos que se mostraran en la informacion del formulario construye el WebControl que 
    ''' contiene la informacion
    ''' </summary>
    ''' <remarks></remarks>

    Public Sub s_llenarInformacion()
        infPrincipal.a_str_textoHtml = web.f_str_controlToHtmlPlano(f_tbl_Informacion(), False)
        infPrincipal.a_str_tabla = m_str_tabla
        infPrincipal.a_int_id = a_int_idRegistroSeleccionado
        infPrincipal.s_eligeTabla()
    End Sub

    ''' <summary>
    ''' Define los datos que se mostraran en la informacion del formulario en un componente WEB
    ''' </summary>
    ''' <returns>Objeto TABLE que contiene la informacion del formulario a mostrar</returns>
    ''' <remarks></remarks>

    Public Function f_tbl_Informacion() As Table

        f_tbl_Informacion = New Table
        Dim tbr_fila As TableRow

        tbr_fila = New TableRow
        Dim tbc_columna As TableCell
        tbc_columna = New TableCell
        Dim obj_registro As rep_reporte = _
            New rep_reporte(Me.a_int_idRegistroSeleccionado, web.f_int_usuarioActual())

        tbc_columna.Controls.Add(New LiteralControl("<br/>"))
        'nombre
        Dim lbl_valor As Label = New Label
        Dim lbl_etiqueta As Label = New Label
        lbl_valor.CssClass = "lbl_textoInformacion"
        lbl_etiqueta.CssClass = "lbl_etiquetaInformacion"
        lbl_etiqueta.Text = res_metadata.rep_reporte_reporte & ": "
        lbl_valor.Text = obj_registro.a_str_reporte
        tbc_columna.Controls.Add(lbl_etiqueta)
        tbc_columna.Controls.Add(New LiteralControl("<br/>"))
        tbc_columna.Controls.Add(lbl_valor)
        tbc_columna.Controls.Add(New LiteralControl("<br/>"))
        'codigo
        lbl_valor = New Label
        lbl_etiqueta = New Label
        lbl_valor.CssClass = "lbl_textoInformacion"
        lbl_etiqueta.CssClass = "lbl_etiquetaInformacion"
        lbl_etiqueta.Text = res_metadata.rep_reporte_reporte_codigo & ": "
        lbl_valor.Text = obj_registro.a_str_reporte_codigo
        tbc_columna.Controls.Add(lbl_etiqueta)
        tbc_columna.Controls.Add(New LiteralControl("<br/>"))
        tbc_columna.Controls.Add(lbl_valor)
        obj_registro = Nothing

        tbr_fila.Controls.Add(tbc_columna)
        f_tbl_Informacion.Controls.Add(tbr_fila)
    End Function


    ''' <summary>
    ''' Carga el control Tab de manera dinamica dependiendo del tab que se deba mostrar
    ''' </summary>
    ''' <param name="p_str_nombreControl">Nombre del tab que se debe mostrar</param>
    Protected Sub s_mostrarTab(ByVal p_str_nombreControl As String)
        m_mvw.SetActiveView(m_mvw.FindControl("svw_" & p_str_nombreControl))
        'ESTO SE HACE OBJECT POR MEDIO DE REFLECTION POR AHORA PARA NO ACOPLAR A SAMMCONTROL Y NO DEPENDER DE 
        'UN LLENADO POR SESSIONES
        Dim obj_control As Object = m_mvw.Controls.Item(m_mvw.ActiveViewIndex).FindControl(p_str_nombreControl)
        Dim nfo_metodo As MethodInfo = obj_control.GetType().GetMethod("s_enlazar")
        Try
            nfo_metodo.Invoke(obj_control, New Object() {a_int_idRegistroSeleccionado})
        Catch exc_Exception As Exception
            Throw New Exception("Error no controlado: " & If(exc_Exception.InnerException, exc_Exception).Message, If(exc_Exception.InnerException, exc_Exception))
        End Try
    End Sub

    ''' <summary>
    ''' Crea dinamicamente los multiview que contiene las secciones del formularios acorde a la 
    ''' funcionalidad 3 ascx creadas dentro del formulario aspx con los tab
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub s_crearViews()
        Dim dta_funcionalidad As Data.DataTable = gui_funcionalidad.f_dttgui_funcionalidades("id_tipofuncionalidad=" & capadatos.GUI.enu_gui_tipoRegistro.TabForm & _
                                    " and nombreControl='" & m_str_tabla.Replace("'", "''") & "'", "", "", "")

        'se recorre la tabla obteniendo los controles ascx que se deben cargar en el control tab
        If dta_funcionalidad.Rows.Count > 0 Then
            Dim int_idFormulario As Integer = CType(dta_funcionalidad.Rows(0)("id"), Integer)
            'ahora obtengo las funcionalidades tipo 1, las secciones de mi formulario
            dta_funcionalidad = gui_funcionalidad.f_dttgui_funcionalidades("id_tipofuncionalidad=" & capadatos.GUI.enu_gui_tipoRegistro.Tab & _
                                        " and id_funcionalidad=" & int_idFormulario, "orden", "", "")
            m_mvw = New MultiView
            For Each dtr_Fila As Data.DataRow In dta_funcionalidad.Rows
                Dim vw_vista As New View()
                vw_vista.ID = "svw_" & dtr_Fila.Item("nombreControl")
                'se crea un panel para cada formulario de esta seccion
                Dim tbl_espaciadorTab As New Table
                tbl_espaciadorTab.CellPadding = 0
                tbl_espaciadorTab.CellSpacing = 0
                tbl_espaciadorTab.Width = New Unit(100, UnitType.Percentage)
                Dim tbr_fila As New TableRow
                Dim tbc_columna As New TableCell
                tbc_columna.ColumnSpan = 3
                tbc_columna.CssClass = "tbl_marcoFormulario"
                Dim str_nombreControl As String
                Dim ctl_control As System.Web.UI.Control
                'se carga el control ascx con el formulario a mostrar
                If dtr_Fila.Item("nombreControl") <> m_str_tabla Then
                    str_nombreControl = CType(dtr_Fila.Item("nombreControl"), String)
                    ctl_control = LoadControl("../../controles/rep/" & str_nombreControl & ".ascx")
                Else
                    str_nombreControl = m_str_tabla
                    If web.f_str_leerPreferencia("samm_disposicionPantalla") <> "" AndAlso _
                       web.f_str_leerPreferencia("samm_disposicionPantalla") <> "1" Then
                        ctl_control = LoadControl("../../controles/formsH/" & str_nombreControl & ".ascx")
                    Else
                        ctl_control = LoadControl("../../controles/formsV/" & str_nombreControl & ".ascx")
                    End If
                    m_obj_formulario = ctl_control
                    'se actualiza la grilla para cuando los formularios tengan posibilidades de crear registros
                    'se desencadene este evento
                    AddHandler DirectCast(ctl_control, formularioASCX).ActualizaGrilla, AddressOf s_enlazarGrilla
                End If
                ctl_control.ID = str_nombreControl
                tbc_columna.Controls.Add(ctl_control)
                tbr_fila.Controls.Add(tbc_columna)
                tbl_espaciadorTab.Controls.Add(tbr_fila)

                'ahora las columnas de las imagenes del pie de pagina, esones para facilitar el rendimiento

                tbr_fila = New TableRow
                tbc_columna = New TableCell
                Dim img_pieFormulario As Image
                img_pieFormulario = New Image
                img_pieFormulario.ImageUrl = "../../images/interfaz/pieFormIzq.png"
                tbc_columna.Controls.Add(img_pieFormulario)
                tbc_columna.HorizontalAlign = HorizontalAlign.Left
                tbc_columna.Width = New Unit(8, UnitType.Pixel)
                tbr_fila.Controls.Add(tbc_columna)
                'columna del medio
                tbc_columna = New TableCell
                tbc_columna.CssClass = "td_pieFormulario"
                tbr_fila.Controls.Add(tbc_columna)
                'columna derecha
                tbc_columna = New TableCell
                img_pieFormulario = New Image
                img_pieFormulario.ImageUrl = "../../images/interfaz/pieFormDer.png"
                tbc_columna.Controls.Add(img_pieFormulario)
                tbc_columna.HorizontalAlign = HorizontalAlign.Right
                tbc_columna.Width = New Unit(8, UnitType.Pixel)
                tbr_fila.Controls.Add(tbc_columna)

                tbl_espaciadorTab.Controls.Add(tbr_fila)
                vw_vista.Controls.Add(tbl_espaciadorTab)
                m_mvw.Views.Add(vw_vista)
            Next
            m_mvw.ActiveViewIndex = 0
            m_mvw.ID = "mvw_secciones"
        End If
    End Sub

    ''' <summary>
    ''' Actualiza la grilla principal con los nuevos datos o el reordenamiento de los datos de acuerdo a
    ''' una busqueda. 
    ''' </summary>
    ''' <param name="sender">Control que provoco la ejecucion del metodo</param>
    ''' <param name="e">Informacion adicional del evento. Si no es cargada se utiliza el filtro 
    ''' definido en la propiedad FiltroGrilla</param>
    ''' <remarks>Recuerde que la grilla tiene definido paginacion automatica por lo que esta se debe manejar a nivel de la consulta inicial</remarks>
    Public Sub s_enlazarGrilla(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim str_filtro As String = ""
        If Not e Is Nothing AndAlso TypeOf e Is CommandEventArgs Then
            If CType(e, CommandEventArgs).CommandName.ToLower = "actualizagrilla" Then
                str_filtro = CType(e, CommandEventArgs).CommandArgument
            ElseIf CType(e, CommandEventArgs).CommandName.ToLower = "guardarregistro" Then
                str_filtro = Me.griPrincipal.a_str_filtro
                Me.griPrincipal.a_int_indiceSeleccionado = 0
                Me.griPrincipal.a_int_valorSeleccionado = m_obj_formulario.a_int_idRegistroSeleccionado
                Me.s_seleccionarItemGrilla(Me, New System.Web.UI.WebControls.CommandEventArgs("", m_obj_formulario.a_int_idRegistroSeleccionado))
            End If
        Else
            str_filtro = Me.griPrincipal.a_str_filtro
        End If
        If str_filtro Is Nothing Then str_filtro = ""
        imbExportar.OnClientClick = "javascript: window.open('../../forms/general/exportarDatos.aspx?tbl=" & _
                                    m_str_tabla & "&f=" & str_filtro.Replace("'%", "alt_491").Replace("%'", "alt_492").Replace("'", "alt_39") & "','_blank');return false;"
        DirectCast(Page.Master.FindControl("upp_botones"), UpdatePanel).Update()
        Dim dtt_numCuentas As Data.DataTable = rep_reporte.f_dttrep_reportes(str_filtro, "1", "count(*) as cuenta", _
                                                 web.f_str_empresaActual("rep_reporte"))
        Me.griPrincipal.s_establecerCantidadTotalRegistros(CType(dtt_numCuentas.Rows(0)("cuenta"), Integer))

        Dim dta_tablaPrincipal As Data.DataTable = rep_reporte.f_dttrep_reportes(str_filtro, " fechaModificacion DESC ", _
            Aplicacion.f_str_topBusquedas(str_filtro, Me.griPrincipal.s_obtenerNumeroRegistros()) & web.f_str_columnasGrilla("rep_reporte", False, True, False), _
            IIf(Aplicacion.f_bol_tablaMultiempresa("rep_reporte"), web.f_str_empresaActual(), "") _
             )
        Me.griPrincipal.a_str_filtro = str_filtro
        Me.griPrincipal.s_enlazar(dta_tablaPrincipal, False)
        If dta_tablaPrincipal.Rows.Count = 1 And m_obj_formulario.a_enu_estadoFormulario <> enu_estadoFormulario.NUEVO Then
            Me.griPrincipal.a_int_indiceSeleccionado = 0
            Me.s_seleccionarItemGrilla(Me.griPrincipal, _
                                        New System.Web.UI.WebControls.CommandEventArgs("seleccion", _
                                                                                       dta_tablaPrincipal.Rows(0).Item("id")))
        Else
            s_llenarInformacion()
        End If
    End Sub

    ''' <summary>
    ''' Establece el estado inicial del formulario
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub s_estadoInicial()
        Me.a_int_idRegistroSeleccionado = 0
        Me.griPrincipal.a_int_indiceSeleccionado = -1
        Me.griPrincipal.a_int_valorSeleccionado = 0
        m_obj_formulario.a_int_idRegistroSeleccionado = 0
        If Not Page.IsPostBack Then
            m_obj_formulario.a_enu_estadoFormulario = enu_estadoFormulario.BUSCAR
        End If
        Me.s_mostrarTab(m_str_tabla)
        Me.Tabs.s_inhabilitarLinks()
        Me.barraHerramientas.a_bln_inhabilitarTodos = True
        Me.barraHerramientas.s_enlazar(False)
        Me.imbEliminar.Enabled = False
        s_removerSeleccionGrilla(Me.griPrincipal)
    End Sub

    ''' <summary>
    ''' Obtiene los nombres correctos de los archivos que despiertan ventanas modales por
    ''' de la propiedad complex y los despliega en el control popup
    ''' </summary>
    ''' <param name="p_str_comando">Nombre del archivo ASCX/ASPX a mostrar o indicacion de que este debe estar 
    ''' cargado en el control popup</param>
    ''' <remarks></remarks>
    Private Sub s_accionBarra(ByVal p_str_comando As String)
        'se carga la referencia de los label de edicion de la pagina
        Dim str_modulo As String = Request.Url.Segments(Request.Url.Segments.Length - 2).Substring(0, 3)

        Dim rsc_paginaResources As New ResourceManager( _
        "Resources.res_etiquetas_" & str_modulo, Assembly.Load("App_GlobalResources"))

        popup.a_str_titulo = rsc_paginaResources.GetString(p_str_comando.Split("|")(1))
        popup.a_str_control = str_modulo & "/" & p_str_comando.Split("|")(1) & ".ascx"
        popup.a_str_parametro = Me.a_int_idRegistroSeleccionado

        popup.a_bol_visible = True
    End Sub

    ''' <summary>
    ''' Procesa los diferentes eventos enviados por el popup para lanzar las
    ''' acciones respectivas del formulario sobre el registro en curso
    ''' </summary>
    ''' <param name="sender">Control que invoco el evento</param>
    ''' <param name="e">Información adicional del evento</param>
    ''' <remarks></remarks>
    Protected Sub popup_aceptar(ByVal sender As Object, ByVal e As System.EventArgs) Handles popupInterno.aceptar
        If Not e Is Nothing Then
            If CType(e, CommandEventArgs).CommandName = "aceptarConfirmar" Then
                If CType(e, CommandEventArgs).CommandArgument = "eliminar" Then
                    'se realiza esta operacion como un borrado logico
                    Dim str_error As String = ""
                    Dim obj_registro As rep_reporte = New rep_reporte(web.f_int_usuarioActual())
                    obj_registro.a_int_id = Me.a_int_idRegistroSeleccionado
                    obj_registro.a_bol_active = False
                    str_error = obj_registro.f_strActivar(Nothing)
                    If str_error <> "" Then
                        Throw New Exception(str_error)
                    End If
                    m_obj_formulario.a_enu_estadoFormulario = enu_estadoFormulario.BUSCAR
                    s_enlazarGrilla(Nothing, Nothing)
                    s_estadoInicial()
                End If
            End If
            DirectCast(Page.Master.FindControl("upp_detalle"), UpdatePanel).Update()
        End If
    End Sub

    ''' <summary>
    ''' Carga los valores iniciales enviados por parametros
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub s_parametrosURL()
        'si existe el parametro de nuevo se crea el elemento
        If Me.Request.QueryString("nuevo") = "1" Then imbNuevo_Click(Nothing, Nothing)

        'si existe el valor del query string id se carga el registro con el id definido
        If Me.Request.QueryString("id") <> "" Then
            a_int_idRegistroSeleccionado = CType(Me.Request.QueryString("id"), Integer)
            Me.griPrincipal.a_int_valorSeleccionado = CType(Me.Request.QueryString("id"), Integer)
            Me.griPrincipal.a_str_filtro = "id=" & Me.Request.QueryString("id")
            Me.griPrincipal.a_int_indiceSeleccionado = 0
            s_mostrarTab(m_str_tabla)
        End If
        If Me.Request.QueryString("qry") <> "" Then
            If Me.griPrincipal.a_str_filtro <> "" Then Me.griPrincipal.a_str_filtro &= " and "
            Me.griPrincipal.a_str_filtro &= web.f_str_filtroUrl(Me.Request.QueryString("qry"))
        End If
    End Sub

#End Region

#End Region

End Class
#End Region
