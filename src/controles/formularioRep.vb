Imports samm_web
Imports capadatos.samm_datos
Imports samm_logica

Namespace Global.samm_controles
    ''' <summary>
    ''' Formulario de registro de las tablas del módulo de reportes (nombre y código);
    ''' cada tabla da su registro y las maestras vertical y horizontal su disposición.
    ''' </summary>
    Public MustInherit Class formularioRep
        Inherits formularioASCX

        Protected txt_nombre, txt_codigo As TextBox
        Protected lbl_mensaje As Label
        Protected WithEvents btn_guardar As Button

        '>registro de la tabla del formulario; con id 0 uno nuevo
        Protected MustOverride Function f_obj_registro(ByVal p_int_id As Integer) As rep_registro

        Public Overrides Function f_str_obtenerFiltro() As String
            Dim l_str_campo As String = f_obj_registro(0).a_str_campo
            Dim l_str_filtro As String = ""
            If txt_nombre.Text <> "" Then l_str_filtro = l_str_campo & " like '%" & txt_nombre.Text.Replace("'", "''") & "%'"
            If txt_codigo.Text <> "" Then l_str_filtro &= If(l_str_filtro = "", "", " and ") & l_str_campo & "_codigo like '%" & txt_codigo.Text.Replace("'", "''") & "%'"
            Return l_str_filtro
        End Function

        Public Overrides Sub s_enlazar(ByVal p_int_id As Integer)
            lbl_mensaje.Text = ""
            If p_int_id <> 0 Then
                Dim l_obj_registro As rep_registro = f_obj_registro(p_int_id)
                txt_nombre.Text = l_obj_registro.a_str_nombre
                txt_codigo.Text = l_obj_registro.a_str_codigo
                a_str_uid = l_obj_registro.a_str_uid
                a_int_idRegistroSeleccionado = p_int_id
                a_enu_estadoFormulario = enu_estadoFormulario.Editar
            ElseIf a_enu_estadoFormulario = enu_estadoFormulario.Editar Then
                'sin registro seleccionado no se edita: se vuelve a buscar
                a_enu_estadoFormulario = enu_estadoFormulario.Buscar
            End If
            'un duplicado conserva los valores pero es un registro nuevo
            If a_enu_estadoFormulario = enu_estadoFormulario.Duplicar Then a_str_uid = Nothing
        End Sub

        Protected Overrides Sub s_limpiar()
            txt_nombre.Text = ""
            txt_codigo.Text = ""
            a_str_uid = Nothing
        End Sub

        Protected Sub btn_guardar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_guardar.Click
            Dim l_bln_editar As Boolean = a_enu_estadoFormulario = enu_estadoFormulario.Editar
            Dim l_obj_registro As rep_registro = f_obj_registro(If(l_bln_editar, a_int_idRegistroSeleccionado, 0))
            l_obj_registro.a_str_nombre = txt_nombre.Text
            l_obj_registro.a_str_codigo = txt_codigo.Text
            l_obj_registro.a_str_empresa = web.f_str_empresaActual(l_obj_registro.a_str_tabla)
            lbl_mensaje.Text = l_obj_registro.f_str_guardar()
            If lbl_mensaje.Text <> "" Then Exit Sub
            a_int_idRegistroSeleccionado = l_obj_registro.a_int_id
            s_actualizarGrilla(l_obj_registro.a_int_id)
        End Sub

        Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
            'se guarda lo que el usuario puede: editar el registro o crear uno nuevo
            Select Case a_enu_estadoFormulario
                Case enu_estadoFormulario.Editar
                    btn_guardar.Visible = a_bln_puedeEditar
                Case enu_estadoFormulario.Buscar
                    btn_guardar.Visible = False
                Case Else
                    btn_guardar.Visible = a_bln_puedeCrear
            End Select
            MyBase.OnPreRender(e)
        End Sub
    End Class

    Public Class controles_forms_rep_categoria
        Inherits formularioRep
        Protected Overrides Function f_obj_registro(ByVal p_int_id As Integer) As rep_registro
            Return New rep_categoria(p_int_id, web.f_int_usuarioActual)
        End Function
    End Class

    Public Class controles_forms_rep_reporte
        Inherits formularioRep
        Protected Overrides Function f_obj_registro(ByVal p_int_id As Integer) As rep_registro
            Return New rep_reporte(p_int_id, web.f_int_usuarioActual)
        End Function
    End Class

    Public Class controles_forms_rep_campoReporte
        Inherits formularioRep
        Protected Overrides Function f_obj_registro(ByVal p_int_id As Integer) As rep_registro
            Return New rep_campoReporte(p_int_id, web.f_int_usuarioActual)
        End Function
    End Class

    Public Class controles_forms_rep_opcionReporte
        Inherits formularioRep
        Protected Overrides Function f_obj_registro(ByVal p_int_id As Integer) As rep_registro
            Return New rep_opcionReporte(p_int_id, web.f_int_usuarioActual)
        End Function
    End Class
End Namespace
