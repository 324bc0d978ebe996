<%@ Page Language="VB" AutoEventWireup="false" Inherits="AccessDenied" %>
<!DOCTYPE html>
<html><head runat="server"><title>Access denied</title></head>
<body><form id="form1" runat="server">
  <p>You do not have rights to this page.</p>
  <asp:LinkButton ID="lnkcontinue" runat="server" Text="Continue" />
</form></body></html>
