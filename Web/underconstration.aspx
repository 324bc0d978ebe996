<%@ Page Language="C#" AutoEventWireup="false" Inherits="UnderConstration" %>
<!DOCTYPE html>
<html><head runat="server"><title>Under construction</title></head>
<body><form runat="server">
  <span id="lblMessage" runat="server">This page is under construction.</span>
  <asp:Button ID="btnBack" runat="server" Text="Back" />
</form></body></html>
