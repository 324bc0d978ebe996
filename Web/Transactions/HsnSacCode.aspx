<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="Transactions_HsnSacCode" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <h2>HSN / SAC codes</h2>
  <span id="lblMessage" runat="server"></span>
  <asp:DropDownList ID="ddlNewHSNSACType" runat="server">
    <asp:ListItem Value="1" Text="HSN" />
    <asp:ListItem Value="2" Text="SAC" />
  </asp:DropDownList>
  <asp:TextBox ID="txtNewHSNSACCode" runat="server" />
  <asp:TextBox ID="txtNewDescription" runat="server" />
  <asp:Button ID="btnAdd" runat="server" Text="Add" UseSubmitBehavior="false" />
  <asp:GridView ID="gvHSNSACCode" runat="server" AutoGenerateColumns="false">
    <Columns>
      <asp:BoundField DataField="Code" HeaderText="Code" />
      <asp:BoundField DataField="Description" HeaderText="Description" />
      <asp:BoundField DataField="Code_Type" HeaderText="Type" />
    </Columns>
  </asp:GridView>
</asp:Content>
