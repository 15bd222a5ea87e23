''' <summary>
''' Estados del formulario de registro; los alias que usan las páginas tienen el valor de su estado.
''' </summary>
Public Enum enu_estadoFormulario
    Buscar = 0
    normal = 0
    noEditar = 0
    Nuevo = 1
    Insertar = 1
    Duplicar = 2
    duplicado = 2
    Editar = 3
End Enum

''' <summary>
''' Control base de los formularios de registro que las páginas cargan en sus secciones.
''' </summary>
Public MustInherit Class formularioASCX
    Inherits UserControl

    '>se dispara al guardar, con CommandEventArgs("guardarregistro", id)
    Public Event ActualizaGrilla As EventHandler

    Public a_bln_puedeCrear As Boolean
    Public a_bln_puedeBuscar As Boolean
    Public a_bln_puedeEditar As Boolean

    Public Property a_enu_estadoFormulario() As enu_estadoFormulario
        Get
            Return CType(If(ViewState("a_enu_estadoFormulario"), enu_estadoFormulario.Buscar), enu_estadoFormulario)
        End Get
        Set(ByVal value As enu_estadoFormulario)
            ViewState("a_enu_estadoFormulario") = value
            'al buscar o crear se empieza con el formulario vacío
            If value = enu_estadoFormulario.Buscar OrElse value = enu_estadoFormulario.Nuevo Then s_limpiar()
        End Set
    End Property

    Public Property a_int_idRegistroSeleccionado() As Integer
        Get
            Return CInt(If(ViewState("a_int_idRegistroSeleccionado"), 0))
        End Get
        Set(ByVal value As Integer)
            ViewState("a_int_idRegistroSeleccionado") = value
        End Set
    End Property

    Public Property a_str_uid() As String
        Get
            Return CStr(ViewState("a_str_uid"))
        End Get
        Set(ByVal value As String)
            ViewState("a_str_uid") = value
        End Set
    End Property

    ''' <summary>Filtro SQL de la búsqueda con los campos del formulario</summary>
    Public MustOverride Function f_str_obtenerFiltro() As String

    ''' <summary>Muestra el registro p_int_id; con 0 deja el formulario como lo pide su estado</summary>
    Public MustOverride Sub s_enlazar(ByVal p_int_id As Integer)

    Protected MustOverride Sub s_limpiar()

    Protected Sub s_actualizarGrilla(ByVal p_int_id As Integer)
        RaiseEvent ActualizaGrilla(Me, New CommandEventArgs("guardarregistro", p_int_id))
    End Sub
End Class
