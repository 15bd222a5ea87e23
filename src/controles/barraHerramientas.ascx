<%@ Control Inherits="samm_controles.controles_barraHerramientas" %>
<asp:Panel ID="pnl_barra" runat="server" CssClass="pnl_barraHerramientas">
    <asp:Repeater ID="rpt_items" runat="server">
        <ItemTemplate><asp:LinkButton ID="lnk_item" runat="server" CommandName="accionBarra" CssClass="lnk_barra" /></ItemTemplate>
    </asp:Repeater>
</asp:Panel>
