<%@ Page Language="VB" AutoEventWireup="false" Inherits="EngineeringReportViewer" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server"><title>Report</title></head>
<body>
<form id="form1" runat="server">
  <asp:Label ID="lblMessage" runat="server" />
  <CR:CrystalReportViewer ID="CrystalReportViewer1" runat="server" />
  <input type="hidden" id="hdParentPage" runat="server" />
</form>
</body>
</html>
