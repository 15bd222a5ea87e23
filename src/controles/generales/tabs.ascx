<%@ Control Inherits="samm_controles.controles_generales_tabs" %>
<asp:PlaceHolder ID="plh_tabs" runat="server" />
