<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/HRMaster.Master" Inherits="Master_Library_CategoryBudgetDemo" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentHR" runat="server">
  <h2>Task budgets</h2>
  <asp:DropDownList ID="ddlProject" runat="server" />
  <a id="Image1" runat="server"></a>
</asp:Content>
