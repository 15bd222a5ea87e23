<%@ Control Inherits="samm_controles.controles_rep_archivos" %>
<asp:BulletedList ID="bul_archivos" runat="server" CssClass="bul_archivos" />
<asp:FileUpload ID="ful_archivo" runat="server" />
<asp:Button ID="btn_adjuntar" runat="server" Text="Adjuntar" />
