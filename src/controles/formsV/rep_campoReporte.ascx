<%@ Control Inherits="samm_controles.controles_forms_rep_campoReporte" %>
<table class="tbl_formulario">
    <tr><td><asp:Label ID="lbl_nombre" runat="server" AssociatedControlID="txt_nombre" Text="<%$ Resources:res_metadata, rep_campoReporte_campoReporte %>" /></td></tr>
    <tr><td><asp:TextBox ID="txt_nombre" runat="server" MaxLength="100" /></td></tr>
    <tr><td><asp:Label ID="lbl_codigo" runat="server" AssociatedControlID="txt_codigo" Text="<%$ Resources:res_metadata, rep_campoReporte_campoReporte_codigo %>" /></td></tr>
    <tr><td><asp:TextBox ID="txt_codigo" runat="server" MaxLength="20" /></td></tr>
    <tr><td><asp:Button ID="btn_guardar" runat="server" Text="<%$ Resources:res_controles, guardar %>" /> <asp:Label ID="lbl_mensaje" runat="server" CssClass="lbl_mensaje" /></td></tr>
</table>
