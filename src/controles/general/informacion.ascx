<%@ Control Inherits="samm_controles.controles_general_informacion" %>
<asp:Panel ID="pnl_informacion" runat="server" CssClass="pnl_informacion">
    <asp:Literal ID="ltr_informacion" runat="server" />
    <asp:Label ID="lbl_modificacion" runat="server" CssClass="lbl_textoInformacion" />
</asp:Panel>
