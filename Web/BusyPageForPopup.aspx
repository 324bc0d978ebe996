<%@ Page Language="VB" AutoEventWireup="false" Inherits="BusyPageForPopup" %>
<!DOCTYPE html>
<html><head runat="server"><title>Error</title></head>
<body><form id="form1" runat="server">
  <asp:Label ID="lblErrorMsgPart1" runat="server" /><br />
  <asp:Label ID="lbllblErrorMessge" runat="server" /><br />
  <asp:Label ID="lblLogTime" runat="server" />
</form></body></html>
