<%@ Control Inherits="samm_controles.controles_forms_rep_reporte" %>
<table class="tbl_formulario">
    <tr>
        <td><asp:Label ID="lbl_nombre" runat="server" AssociatedControlID="txt_nombre" Text="<%$ Resources:res_metadata, rep_reporte_reporte %>" /></td>
        <td><asp:TextBox ID="txt_nombre" runat="server" MaxLength="100" /></td>
        <td><asp:Label ID="lbl_codigo" runat="server" AssociatedControlID="txt_codigo" Text="<%$ Resources:res_metadata, rep_reporte_reporte_codigo %>" /></td>
        <td><asp:TextBox ID="txt_codigo" runat="server" MaxLength="20" /></td>
        <td><asp:Button ID="btn_guardar" runat="server" Text="<%$ Resources:res_controles, guardar %>" /> <asp:Label ID="lbl_mensaje" runat="server" CssClass="lbl_mensaje" /></td>
    </tr>
</table>
