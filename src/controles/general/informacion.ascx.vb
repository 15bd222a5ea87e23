Namespace Global.samm_controles
    ''' <summary>
    ''' Panel de información del registro seleccionado: el HTML que arma la página y la última modificación.
    ''' </summary>
    Public Class controles_general_informacion
        Inherits UserControl

        Protected ltr_informacion As Literal
        Protected lbl_modificacion As Label

        Public a_str_textoHtml As String
        Public a_str_tabla As String
        Public a_int_id As Integer

        ''' <summary>Muestra la información del registro a_int_id de la tabla a_str_tabla</summary>
        Public Sub s_eligeTabla()
            ltr_informacion.Text = a_str_textoHtml
            lbl_modificacion.Text = ""
            If a_int_id = 0 Then Exit Sub
            Dim l_dtt_registro As DataTable = capadatos.samm_datos.conexion.f_dtt_consultar("select fechaModificacion from " & a_str_tabla & " where id=@p0", a_int_id)
            If l_dtt_registro.Rows.Count > 0 Then lbl_modificacion.Text = "<br/>" & CStr(l_dtt_registro.Rows(0)(0))
        End Sub
    End Class
End Namespace
