' Stand-in of the sign-in service: the user picked from the seed data goes into the session
' with its role and company, then the browser goes back to the page it asked for.
Public Class stubs_ingresar
    Inherits Page

    Protected ddl_usuario As DropDownList
    Protected WithEvents btn_ingresar As Button

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        If IsPostBack Then Exit Sub
        ddl_usuario.DataSource = capadatos.samm_datos.conexion.f_dtt_consultar("select id, usuario from seg_usuario order by id")
        ddl_usuario.DataBind()
    End Sub

    Protected Sub btn_ingresar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_ingresar.Click
        With capadatos.samm_datos.conexion.f_dtt_consultar("select id, id_rol, id_empresa from seg_usuario where id=@p0", CInt(ddl_usuario.SelectedValue)).Rows(0)
            Session("id_usuario") = CInt(.Item("id"))
            Session("id_rol") = CStr(.Item("id_rol"))
            Session("id_empresa") = CStr(.Item("id_empresa"))
        End With
        Response.Redirect(If(Request.QueryString("url"), "~/forms/rep/rep_categoria.aspx"))
    End Sub
End Class
