<%-- Stand-in of the report renderer (report viewer): shows where the report would be drawn. --%>
<%@ Control Inherits="samm_controles.controles_rep_reportView" %>
<asp:Panel ID="pnl_reporte" runat="server" CssClass="pnl_reporte">Visor de reportes (stand-in)</asp:Panel>
