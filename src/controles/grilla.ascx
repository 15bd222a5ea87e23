<%@ Control Inherits="samm_controles.controles_grilla" %>
<asp:GridView ID="grv_datos" runat="server" AutoGenerateColumns="false" AllowPaging="true" AllowSorting="true" PageSize="10"
    DataKeyNames="id" CssClass="grv_grilla" SelectedRowStyle-CssClass="grv_seleccionado" />
<asp:Label ID="lbl_cantidad" runat="server" CssClass="lbl_cantidadRegistros" />
