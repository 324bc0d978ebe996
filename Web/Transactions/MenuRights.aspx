<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="Transactions_MenuRights" %>
<%@ Register Src="~/UserControls/GridviewUsercontrol.ascx" TagPrefix="uc" TagName="GridviewUsercontrol" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <h2>Menu rights</h2>
  <span id="lblMessage" runat="server"></span>
  <uc:GridviewUsercontrol ID="GV" runat="server" />
  <asp:LinkButton ID="imgSaveRights" runat="server" Text="Save" />
  <asp:LinkButton ID="ImageCancel" runat="server" Text="Cancel" />
</asp:Content>
