' Hands popup1 to the inherited popup member at Init, then sets the title label from resources on
' Load.
Imports Resources

Partial Class forms_rep_rep_indicadorSM
    Inherits samm_web.FormularioASPX
    
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        popup = popup1
    End Sub
    
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Uses the same title resource key, forms_rep_indicador, as the rep_indicador page.
        lbl_tituloPagina.Text = res_tituloPagina.forms_rep_indicador
    End Sub
End Class
