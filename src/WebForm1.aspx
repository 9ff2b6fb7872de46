<%@ Page AutoEventWireup="false" Codebehind="WebForm1.aspx.vb" Inherits="vbTracing.WebForm1" %>
<html>
<head><title>WebForm1</title></head>
<body>
<form id="Form1" method="post" runat="server">
<asp:Button id="butError" runat="server" Text="Error" />
</form>
</body>
</html>
