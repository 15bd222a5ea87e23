<%@ Control Inherits="samm_controles.controles_rep_filtro" %>
<asp:Panel ID="pnl_filtro" runat="server" CssClass="pnl_filtro">
    <asp:TextBox ID="txt_filtro" runat="server" />
</asp:Panel>
