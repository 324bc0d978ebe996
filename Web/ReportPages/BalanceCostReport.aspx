<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="ReportPages_BalanceCostReport" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <asp:UpdatePanel ID="uppnlBalCostReport" runat="server">
    <ContentTemplate>
      <h2>Balance cost report</h2>
      <div id="lblMessage" runat="server" visible="false"></div>
      <select id="ProjectCheckList" runat="server"></select>
      <asp:LinkButton ID="lnk_btnSelectprojects" runat="server" Text="Select projects" />
      <asp:Panel ID="pnlAdd" runat="server">
        <asp:Button ID="imgbtnPrint" runat="server" Text="View" Visible="false" />
      </asp:Panel>
    </ContentTemplate>
    <Triggers><asp:PostBackTrigger ControlID="imgbtnPrint" /></Triggers>
  </asp:UpdatePanel>
  <asp:UpdateProgress ID="UpdateProgressBalCostReport" runat="server" AssociatedUpdatePanelID="uppnlBalCostReport"><ProgressTemplate>Please wait...</ProgressTemplate></asp:UpdateProgress>
</asp:Content>
