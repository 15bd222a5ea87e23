<%@ Page Inherits="samm_web.frm_rep_opcionReporte" MasterPageFile="~/master/master/mas_grillaFormularioVertical.master" %>
<asp:Content ContentPlaceHolderID="cph_titulo" runat="server"><asp:Label ID="lbl_tituloPagina" runat="server" Text="<%$ Resources:res_metadata, rep_opcionReporte_opcionReporte %>" /></asp:Content>
<asp:Content ContentPlaceHolderID="cph_botones" runat="server">
    <samm:BotonImagen ID="imbNuevo" runat="server" ImageUrl="~/images/botones/nuevo.gif" AlternateText="Nuevo" ToolTip="Nuevo" />
    <samm:BotonImagen ID="imbDuplicar" runat="server" ImageUrl="~/images/botones/duplicar.gif" AlternateText="Duplicar" ToolTip="Duplicar" />
    <samm:BotonImagen ID="imbBuscar" runat="server" ImageUrl="~/images/botones/buscar.gif" AlternateText="Buscar" ToolTip="Buscar" />
    <samm:BotonImagen ID="imbEliminar" runat="server" ImageUrl="~/images/botones/eliminar.gif" AlternateText="Eliminar" ToolTip="Eliminar" />
    <samm:BotonImagen ID="imbImprimir" runat="server" ImageUrl="~/images/botones/imprimir.gif" AlternateText="Imprimir" ToolTip="Imprimir" />
    <samm:BotonImagen ID="imbColumnas" runat="server" ImageUrl="~/images/botones/columnas.gif" AlternateText="Columnas" ToolTip="Columnas" />
    <samm:BotonImagen ID="imbCompartir" runat="server" ImageUrl="~/images/botones/compartir.gif" AlternateText="Compartir" ToolTip="Compartir" />
    <samm:BotonImagen ID="imbExportar" runat="server" ImageUrl="~/images/botones/exportar.gif" AlternateText="Exportar" ToolTip="Exportar" />
    <samm:BotonImagen ID="imbGirar" runat="server" AlternateText="Girar" ToolTip="Girar" />
    <samm:BotonImagen ID="imbAyuda" runat="server" ImageUrl="~/images/botones/ayuda.gif" AlternateText="Ayuda" ToolTip="Ayuda" />
</asp:Content>
<asp:Content ContentPlaceHolderID="cph_grilla" runat="server"><uc:grilla ID="griPrincipal" runat="server" OnSeleccionar="s_seleccionarItemGrilla" /></asp:Content>
<asp:Content ContentPlaceHolderID="cph_barra" runat="server">
    <uc:informacion ID="infPrincipal" runat="server" />
    <uc:tabs ID="Tabs" runat="server" OnMostrarTab="s_mostrarTab" />
    <uc:barraHerramientas ID="barraHerramientas" runat="server" />
    <uc:popup ID="popupInterno" runat="server" />
</asp:Content>
