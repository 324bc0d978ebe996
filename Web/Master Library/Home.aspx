<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="Master_Library_Home" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <h1>Engineering</h1>
  <asp:Label ID="lblMessage" runat="server" />
</asp:Content>
