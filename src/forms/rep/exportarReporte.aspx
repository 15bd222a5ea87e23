<%@ Page Inherits="samm_web.exportarReporte" %>
<!DOCTYPE html>
<html>
<head runat="server"><meta charset="utf-8" /><title>SAMM</title></head>
<body>
<form id="form1" runat="server">
    <asp:ScriptManager ID="scm_general" runat="server" EnablePartialRendering="false" />
    <uc:reportView ID="ReportView1" runat="server" />
</form>
</body>
</html>
