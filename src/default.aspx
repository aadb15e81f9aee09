<%@ Page Language="C#" AutoEventWireup="false" Inherits="DBViewPrensa._default" %>
<html>
<head><meta http-equiv="Content-Type" content="text/html; charset=utf-8" /><title>Acreditaciones de prensa</title></head>
<body>
<form id="Form1" method="post" runat="server">
<asp:Image id="Image1" runat="server" ImageUrl="http://www.evlarix.example/comercioexterior/images_ce/expocomex.jpg" />
<asp:Label id="Label1" runat="server" Font-Bold="True">Acreditaciones de prensa</asp:Label><br />
<asp:Label id="Label2" runat="server">Exposición</asp:Label>
<asp:Label id="Label4" runat="server">Acreditados</asp:Label><br />
<asp:HyperLink id="HyperLink1" runat="server" NavigateUrl="detalle_totales.aspx?expo=CE">Comercio Exterior</asp:HyperLink>
<asp:Label id="lblCantidadCE" runat="server" />
</form>
</body>
</html>
