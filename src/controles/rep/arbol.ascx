<%@ Control Inherits="samm_controles.controles_rep_arbol" %>
<asp:TreeView ID="trv_categorias" runat="server" CssClass="trv_arbol" />
