Namespace Global.samm_controles
    ''' <summary>Árbol de los indicadores: las categorías de reportes activas</summary>
    Public Class controles_rep_arbol
        Inherits UserControl

        Protected trv_categorias As TreeView

        Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
            ' Nodes are added only on the first request, so postbacks don't add them again.
            If IsPostBack Then Exit Sub
            ' Categories come sorted by name and limited to the company f_str_empresaActual gives
            ' for rep_categoria; each node shows the name and carries the id as its value.
            For Each l_dtr_categoria As DataRow In capadatos.samm_datos.rep_categoria.f_dttrep_categorias("", "categoria", "id, categoria", samm_logica.web.f_str_empresaActual("rep_categoria")).Rows
                trv_categorias.Nodes.Add(New TreeNode(CStr(l_dtr_categoria("categoria")), CStr(l_dtr_categoria("id"))))
            Next
        End Sub
    End Class
End Namespace
