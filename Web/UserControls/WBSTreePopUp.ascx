<%@ Control Language="VB" AutoEventWireup="false" Inherits="UserControls_WBSTreePopUp" %>
<%@ Register Src="~/UserControls/UCHighriseEngineeringTreeview.ascx" TagPrefix="uc" TagName="Tree" %>
<asp:Panel ID="pnlSearchPopup" runat="server">
  <asp:TextBox ID="txtSearch" runat="server" />
  <asp:ImageButton ID="imgSearch" runat="server" AlternateText="Search" />
  <div id="divSearch" runat="server" visible="false">
    <uc:Tree ID="tvwTaskLibrary" runat="server" />
    <asp:LinkButton ID="BtnClose" runat="server" Text="Close" />
  </div>
  <asp:Label ID="lblMessage" runat="server" />
</asp:Panel>
<asp:HiddenField ID="hdProjNo" runat="server" />
<asp:HiddenField ID="hdTaskType" runat="server" />
<asp:HiddenField ID="hdLibraryNo" runat="server" />
