''' <summary>
''' Página base de los formularios: exige un usuario en la sesión y guarda el popup que la página usa.
''' </summary>
Public Class FormularioASPX
    Inherits Page

    '>popup de la página, cada página lo asigna en su Init
    Public popup As samm_controles.controles_general_popup

    Protected Overrides Sub OnPreInit(ByVal e As EventArgs)
        'sin usuario en la sesión se va a ingresar y se vuelve a esta página
        If Session("id_usuario") Is Nothing Then
            Response.Redirect("~/stubs/ingresar.aspx?url=" & Server.UrlEncode(Request.RawUrl))
        End If
        MyBase.OnPreInit(e)
    End Sub

    ''' <summary>Quita la selección de la grilla</summary>
    Public Sub s_removerSeleccionGrilla(ByVal p_gri_grilla As samm_controles.controles_grilla)
        p_gri_grilla.a_int_indiceSeleccionado = -1
        p_gri_grilla.a_int_valorSeleccionado = 0
    End Sub
End Class
