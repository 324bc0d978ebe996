<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/Site.Master" Inherits="DordezoSupportDesk" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentLogin" runat="server">
  <h2>Support desk</h2>
  <asp:Label ID="lblErrorMsgPart1" runat="server" /><br />
  <asp:Label ID="lbllblErrorMessge" runat="server" /><br />
  <asp:Label ID="lblLogTime" runat="server" /><br />
  <asp:LinkButton ID="lbtnLoginAgain" runat="server" Text="Login again" />
</asp:Content>
