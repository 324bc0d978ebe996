<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="Transactions_BudgetEntry" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <h2>Budget entry</h2>
  <div id="lblMsg" runat="server"></div>
  <div id="lblErrorMsg" runat="server" visible="false"></div>
  <div id="lblMessage" runat="server"></div>
  <asp:DropDownList ID="ddlProject" runat="server" />
  <asp:RadioButtonList ID="rdoidentification" runat="server" RepeatDirection="Horizontal">
    <asp:ListItem Value="0" Text="WBS" Selected="True" />
    <asp:ListItem Value="1" Text="Identification" />
  </asp:RadioButtonList>
  <div id="divwaitInProgress1" runat="server"></div>
</asp:Content>
