<%@ Control Inherits="samm_controles.controles_general_popup" %>
<asp:Panel ID="pnl_popup" runat="server" CssClass="pnl_popup" Visible="false">
    <asp:Label ID="lbl_samm" runat="server" CssClass="lbl_samm" Text="SAMM" Visible="false" />
    <asp:Label ID="lbl_titulo" runat="server" CssClass="lbl_tituloPopup" />
    <div><asp:Label ID="lbl_mensaje" runat="server" CssClass="lbl_mensajePopup" /></div>
    <asp:PlaceHolder ID="plh_control" runat="server" />
    <div>
        <asp:Button ID="btn_aceptar" runat="server" Text="<%$ Resources:res_controles, aceptar %>" />
        <asp:Button ID="btn_cancelar" runat="server" Text="<%$ Resources:res_controles, cancelar %>" />
    </div>
</asp:Panel>
