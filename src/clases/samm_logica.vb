Imports System.IO
Imports System.Text.RegularExpressions
Imports capadatos.samm_datos

Namespace Global.samm_logica

    ''' <summary>Datos del sitio y del usuario en la sesión y preferencias del navegador</summary>
    Public Class web
        Private Shared ReadOnly Property Contexto() As HttpContext
            Get
                Return HttpContext.Current
            End Get
        End Property

        Public Shared Function f_str_leerPreferencia(ByVal p_str_nombre As String) As String
            Dim l_coo As HttpCookie = Contexto.Request.Cookies(p_str_nombre)
            Return If(l_coo Is Nothing, "", l_coo.Value)
        End Function

        ''' <summary>Formulario a lo ancho (maestra horizontal), la misma prueba que Page_PreInit</summary>
        Public Shared Function f_bol_formularioHorizontal() As Boolean
            Return f_str_leerPreferencia("samm_disposicionPantalla") <> "" AndAlso f_str_leerPreferencia("samm_disposicionPantalla") <> "1"
        End Function

        Public Shared Function f_str_rolActual() As String
            Return CStr(Contexto.Session("id_rol"))
        End Function

        Public Shared Function f_int_usuarioActual() As Integer
            Return CInt(Contexto.Session("id_usuario"))
        End Function

        ''' <summary>Empresa actual; para una tabla que no es multiempresa, vacía</summary>
        Public Shared Function f_str_empresaActual(Optional ByVal p_str_tabla As String = "") As String
            If p_str_tabla <> "" AndAlso Not Aplicacion.f_bol_tablaMultiempresa(p_str_tabla) Then Return ""
            Return CStr(Contexto.Session("id_empresa"))
        End Function

        ''' <summary>La empresa actual no tiene empresas hijas</summary>
        Public Shared Function f_bln_empresaActualEsHoja() As Boolean
            Return CInt(conexion.f_obj_ejecutar("select count(*) from gen_empresa where id_empresaPadre=@p0", f_str_empresaActual())) = 0
        End Function

        Public Shared Function f_str_textoDesdeArchivoRecurso(ByVal p_str_archivo As String, ByVal p_str_clave As String) As String
            Return CStr(HttpContext.GetGlobalResourceObject(p_str_archivo, p_str_clave))
        End Function

        Public Shared Function f_str_sitioWeb() As String
            Return Contexto.Request.Url.GetLeftPart(UriPartial.Authority) & Contexto.Request.ApplicationPath.TrimEnd("/"c)
        End Function

        Public Shared Function f_str_controlToHtmlPlano(ByVal p_ctl_control As Control, ByVal p_bln_conEstilos As Boolean) As String
            Using l_stw As New StringWriter, l_htw As New HtmlTextWriter(l_stw)
                p_ctl_control.RenderControl(l_htw)
                Return l_stw.ToString
            End Using
        End Function

        ''' <summary>
        ''' Filtro que llega por la URL: condiciones columna, operador y valor (número o texto entre comillas)
        ''' unidas por and u or; otro texto no es un filtro.
        ''' </summary>
        Public Shared Function f_str_filtroUrl(ByVal p_str_filtro As String) As String
            Const l_str_condicion As String = "[a-z_]\w*\s*(=|<>|!=|<=|>=|<|>|\s(not\s+)?like\s)\s*(-?\d+(\.\d+)?|'([^']|'')*')"
            If Not Regex.IsMatch(p_str_filtro, "^\s*" & l_str_condicion & "(\s+(and|or)\s+" & l_str_condicion & ")*\s*$", RegexOptions.IgnoreCase) Then
                Throw New ArgumentException("Filtro no válido: " & p_str_filtro)
            End If
            Return p_str_filtro
        End Function

        ''' <summary>Columnas de la grilla de la tabla: id, el nombre y el código</summary>
        Public Shared Function f_str_columnasGrilla(ByVal p_str_tabla As String, ByVal p_bln_conTabla As Boolean, ByVal p_bln_visibles As Boolean,
                                                    Optional ByVal p_bln_exportar As Boolean = False) As String
            Dim l_str_campo As String = p_str_tabla.Substring(p_str_tabla.IndexOf("_"c) + 1)
            Return "id, " & l_str_campo & ", " & l_str_campo & "_codigo"
        End Function
    End Class

    ''' <summary>Reglas generales de la aplicación</summary>
    Public Class Aplicacion
        ''' <summary>Una tabla es multiempresa si sus registros llevan la empresa (columna id_empresa)</summary>
        Public Shared Function f_bol_tablaMultiempresa(ByVal p_str_tabla As String) As Boolean
            Return CInt(conexion.f_obj_ejecutar("select count(*) from pragma_table_info(@p0) where name='id_empresa'", p_str_tabla)) > 0
        End Function

        ''' <summary>Un registro por defecto no se puede eliminar</summary>
        Public Shared Function f_bln_registroPorDefecto(ByVal p_str_uid As String) As Boolean
            Return CInt(conexion.f_obj_ejecutar("select count(*) from gen_registroPorDefecto where uid=@p0", p_str_uid)) > 0
        End Function

        ''' <summary>Límite de filas de una búsqueda, antes de la lista de columnas</summary>
        Public Shared Function f_str_topBusquedas(ByVal p_str_filtro As String, ByVal p_int_registros As Integer) As String
            Return "top " & p_int_registros & " "
        End Function
    End Class

    ''' <summary>Permisos del rol sobre las funcionalidades (tablas)</summary>
    Public Class Seguridad
        Private m_dtt_permisos As DataTable

        Public Sub s_setPermisos(ByVal p_int_rol As Integer)
            m_dtt_permisos = conexion.f_dtt_consultar("select funcionalidad, accion from seg_permiso where id_rol=@p0", p_int_rol)
        End Sub

        Public Function f_bln_tienePermiso(ByVal p_str_funcionalidad As String, ByVal p_str_accion As String) As Boolean
            Return m_dtt_permisos.Select("funcionalidad='" & p_str_funcionalidad.Replace("'", "''") & "' and accion='" & p_str_accion.Replace("'", "''") & "'").Length > 0
        End Function
    End Class

End Namespace
