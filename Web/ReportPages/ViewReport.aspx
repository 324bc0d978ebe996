<%@ Page Language="VB" AutoEventWireup="false" Inherits="ViewReport" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>Report</title></head>
<body>
<form id="form1" runat="server">
  <asp:HyperLink ID="hlinkBack" runat="server" Text="Back" />
  <asp:Label ID="lblMessage" runat="server" />
  <CR:CrystalReportViewer ID="CrystalReportViewer1" runat="server" />
  <input type="hidden" id="hdParentPage" runat="server" />
</form>
</body>
</html>
