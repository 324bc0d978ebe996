<%@ Page Language="VB" AutoEventWireup="false" Inherits="About" %>
<!DOCTYPE html>
<html><head runat="server"><title>About</title></head>
<body><form id="form1" runat="server">
  <asp:Label ID="lblTitle" runat="server" /><br />
  Version <asp:Label ID="lblVersion" runat="server" /><br />
  Build <asp:Label ID="lblBuild" runat="server" />
</form></body></html>
