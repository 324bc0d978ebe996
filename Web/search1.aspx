<%@ Page Language="VB" AutoEventWireup="false" Inherits="Search1" %>
<%@ Register Src="~/UserControls/UCHighriseEngineeringTreeview.ascx" TagPrefix="uc" TagName="Tree" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server"><title>Search</title></head>
<body>
  <form id="form1" runat="server">
    <uc:Tree ID="tvwTaskLibrary" runat="server" />
    <asp:HiddenField ID="hdProjNo" runat="server" />
    <asp:HiddenField ID="hdTaskType" runat="server" />
    <asp:Label ID="lblMessage" runat="server" />
  </form>
</body>
</html>
