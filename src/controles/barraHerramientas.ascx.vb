Namespace Global.samm_controles
    ''' <summary>
    ''' Barra de herramientas del registro: un ítem por entrada de a_str_parametrosLink ("nombre,parámetros|...").
    ''' </summary>
    Public Class controles_barraHerramientas
        Inherits UserControl

        Protected WithEvents rpt_items As Repeater
        '>lleva CommandEventArgs cuyo CommandArgument es "parámetros|nombre"
        Public Event AccionBarra As EventHandler

        Public Property a_str_parametrosLink() As String
            Get
                Return CStr(If(ViewState("a_str_parametrosLink"), ""))
            End Get
            Set(ByVal value As String)
                ViewState("a_str_parametrosLink") = value
            End Set
        End Property

        Public Property a_bln_inhabilitarTodos() As Boolean
            Get
                Return CBool(If(ViewState("a_bln_inhabilitarTodos"), True))
            End Get
            Set(ByVal value As Boolean)
                ViewState("a_bln_inhabilitarTodos") = value
            End Set
        End Property

        ''' <summary>Con p_bln_cargarItems vuelve a crear los ítems desde a_str_parametrosLink</summary>
        Public Sub s_enlazar(ByVal p_bln_cargarItems As Boolean)
            If Not p_bln_cargarItems Then Exit Sub
            rpt_items.DataSource = If(a_str_parametrosLink = "", New String() {}, a_str_parametrosLink.Split("|"c))
            rpt_items.DataBind()
        End Sub

        Protected Sub rpt_items_ItemDataBound(ByVal sender As Object, ByVal e As RepeaterItemEventArgs) Handles rpt_items.ItemDataBound
            Dim l_str_item() As String = CStr(e.Item.DataItem).Split(","c)
            Dim l_lnk_item As LinkButton = CType(e.Item.FindControl("lnk_item"), LinkButton)
            l_lnk_item.CommandArgument = l_str_item(1) & "|" & l_str_item(0)
            l_lnk_item.Text = CStr(GetGlobalResourceObject("res_etiquetas_" & Request.Url.Segments(Request.Url.Segments.Length - 2).Substring(0, 3), l_str_item(0)))
        End Sub

        Protected Sub rpt_items_ItemCommand(ByVal source As Object, ByVal e As RepeaterCommandEventArgs) Handles rpt_items.ItemCommand
            RaiseEvent AccionBarra(Me, New CommandEventArgs(e.CommandName, e.CommandArgument))
        End Sub

        Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
            For Each l_rpi_item As RepeaterItem In rpt_items.Items
                CType(l_rpi_item.FindControl("lnk_item"), LinkButton).Enabled = Not a_bln_inhabilitarTodos
            Next
            MyBase.OnPreRender(e)
        End Sub
    End Class
End Namespace
