<%-- Stand-in of the sign-in service: puts a user of the seed data, its role and company into the session. --%>
<%@ Page Inherits="samm_web.stubs_ingresar" %>
<!DOCTYPE html>
<html>
<head><meta charset="utf-8" /><title>Ingresar</title></head>
<body>
    <form id="form1" runat="server">
        <asp:DropDownList ID="ddl_usuario" runat="server" DataTextField="usuario" DataValueField="id" />
        <asp:Button ID="btn_ingresar" runat="server" Text="Ingresar" />
    </form>
</body>
</html>
