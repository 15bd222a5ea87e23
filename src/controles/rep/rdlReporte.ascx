<%@ Control Inherits="samm_controles.controles_rep_rdlReporte" %>
<asp:Label ID="lbl_archivo" runat="server" CssClass="lbl_archivoRdl" />
<asp:FileUpload ID="ful_archivo" runat="server" />
<asp:Button ID="btn_cargar" runat="server" Text="Cargar" />
