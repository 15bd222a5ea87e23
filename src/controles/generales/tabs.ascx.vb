Namespace Global.samm_controles
    ''' <summary>
    ''' Pestañas con las secciones (gui_funcionalidad tipo Tab) del formulario de la página.
    ''' </summary>
    Public Class controles_generales_tabs
        Inherits UserControl

        Protected plh_tabs As PlaceHolder
        '>la página la enlaza a s_mostrarTab; lleva CommandEventArgs("mostrarTab", nombreControl)
        Public Event MostrarTab As EventHandler

        ''' <summary>Crea una pestaña por sección del formulario de la tabla de la página</summary>
        Public Sub s_enlazar()
            Dim l_str_tabla As String = IO.Path.GetFileNameWithoutExtension(Request.Path)
            Dim l_dtt_formulario As DataTable = capadatos.samm_datos.gui_funcionalidad.f_dttgui_funcionalidades("id_tipofuncionalidad=" & CInt(capadatos.GUI.enu_gui_tipoRegistro.TabForm) & " and nombreControl='" & l_str_tabla.Replace("'", "''") & "'")
            plh_tabs.Controls.Clear()
            If l_dtt_formulario.Rows.Count = 0 Then Exit Sub
            For Each l_dtr_seccion As DataRow In capadatos.samm_datos.gui_funcionalidad.f_dttgui_funcionalidades("id_tipofuncionalidad=" & CInt(capadatos.GUI.enu_gui_tipoRegistro.Tab) & " and id_funcionalidad=" & CInt(l_dtt_formulario.Rows(0)("id")), "orden").Rows
                Dim l_lnk_tab As New LinkButton
                l_lnk_tab.ID = "lnk_" & CStr(l_dtr_seccion("nombreControl"))
                l_lnk_tab.Text = CStr(l_dtr_seccion("nombreControl"))
                l_lnk_tab.CommandArgument = CStr(l_dtr_seccion("nombreControl"))
                l_lnk_tab.CssClass = "lnk_tab"
                AddHandler l_lnk_tab.Command, AddressOf s_lnk_tab_Command
                plh_tabs.Controls.Add(l_lnk_tab)
            Next
        End Sub

        ''' <summary>Con un registro seleccionado todas las secciones se pueden abrir</summary>
        Public Sub s_habilitarLinks(ByVal p_int_idRegistro As Integer)
            For Each l_lnk_tab As LinkButton In plh_tabs.Controls
                l_lnk_tab.Enabled = True
            Next
        End Sub

        ''' <summary>Sin registro solo la primera sección (el formulario) queda abierta</summary>
        Public Sub s_inhabilitarLinks()
            For Each l_lnk_tab As LinkButton In plh_tabs.Controls
                l_lnk_tab.Enabled = l_lnk_tab Is plh_tabs.Controls(0)
            Next
        End Sub

        Private Sub s_lnk_tab_Command(ByVal sender As Object, ByVal e As CommandEventArgs)
            RaiseEvent MostrarTab(Me, New CommandEventArgs("mostrarTab", e.CommandArgument))
        End Sub
    End Class
End Namespace
