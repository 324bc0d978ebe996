<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="Transactions_BudgetFormTreeControl" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <h2>Budget</h2>
  <asp:DropDownList ID="ddlProject" runat="server" />
</asp:Content>
