<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="Transactions_SetBudgetLock" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <h2>Budget lock</h2>
  <asp:HiddenField ID="hdnRoleID" runat="server" />
  <asp:HiddenField ID="hdnGUID" runat="server" />
</asp:Content>
