<%@ Page Language="VB" AutoEventWireup="false" Inherits="TasksTreeviewPopup" %>
<%@ Register Assembly="HighriseTreeView" Namespace="HighriseTreeView" TagPrefix="hr" %>
<!DOCTYPE html>
<html>
<head><title>Tasks</title></head>
<body>
  <form id="form1" runat="server">
    <asp:Label ID="lblHeader" runat="server" Text="Select a task" />
    <asp:Label ID="lblMessage" runat="server" />
    <hr:HighriseTreeview ID="tvTasks" runat="server" PopulateNodesFromClient="false" />
  </form>
</body>
</html>
