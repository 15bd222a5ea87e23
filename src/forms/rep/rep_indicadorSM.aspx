<%@ Page Inherits="samm_web.forms_rep_rep_indicadorSM" %>
<!DOCTYPE html>
<html>
<head runat="server"><meta charset="utf-8" /><title>SAMM</title></head>
<body>
<form id="form1" runat="server">
    <asp:ScriptManager ID="scm_general" runat="server" EnablePartialRendering="false" />
    <h1><asp:Label ID="lbl_tituloPagina" runat="server" /></h1>
    <uc:arbol ID="arbolINDREP" runat="server" />
    <uc:filtro ID="filtro_1" runat="server" />
    <uc:reportView ID="ReportView1" runat="server" />
    <uc:popup ID="popup1" runat="server" />
</form>
</body>
</html>
