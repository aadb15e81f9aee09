<%@ Page Language="C#" AutoEventWireup="false" Inherits="DBViewPrensa.detalle_totales" %>
<%@ Register TagPrefix="prensa" Namespace="DBViewPrensa" Assembly="DBViewPrensa" %>
<html>
<head><meta http-equiv="Content-Type" content="text/html; charset=utf-8" /><title>Detalle de acreditaciones de prensa</title></head>
<body>
<form id="Form1" method="post" runat="server">
<asp:Image id="imgExpo" runat="server" /><br />
<asp:Label id="lblTitulo" runat="server" Font-Bold="True">Periodistas acreditados</asp:Label><br />
<asp:Label id="Label1" runat="server">Cantidad de acreditados:</asp:Label>
<asp:Label id="lblCantidadAcreditados" runat="server" /><br />
<asp:TextBox id="txtBuscar" runat="server" />
<asp:LinkButton id="lbBuscar" runat="server">Buscar</asp:LinkButton>
<asp:LinkButton id="lbExportar" runat="server" OnClick="ExportarAExcel">Exportar a Excel</asp:LinkButton>
<asp:LinkButton id="LinkButton1" runat="server">Volver</asp:LinkButton><br />
<prensa:Grilla id="dg1" runat="server" AllowPaging="True" AllowSorting="True" OnPageIndexChanged="CambioDePagina" OnSortCommand="OrdenarGrilla" />
<asp:LinkButton id="LinkButton2" runat="server">Volver</asp:LinkButton>
</form>
</body>
</html>
