<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="Transactions_BudgetTransactionBrowse" %>
<%@ Register Src="~/UserControls/WbsTreePopUpQC.ascx" TagPrefix="uc" TagName="WbsTree" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <h2>Budget transactions</h2>
  <div id="lblSuccessMsg" runat="server"></div>
  <div id="lblErrorMsg" runat="server"></div>
  <asp:UpdatePanel ID="upWBS" runat="server">
    <ContentTemplate>
      <asp:ImageButton ID="imgbtnWBSFilter" runat="server" AlternateText="WBS" />
      <asp:Label ID="lblWBSFilterInfo" runat="server" />
      <uc:WbsTree ID="WbsTreePopUpQC" runat="server" />
      <asp:HiddenField ID="hdProjectId" runat="server" />
      <asp:HiddenField ID="hdnWBSFilterInfo" runat="server" />
      <asp:HiddenField ID="hdTreeId" runat="server" />
      <asp:HiddenField ID="hd_TreeName" runat="server" />
      <asp:HiddenField ID="hdLibNo" runat="server" />
      <asp:HiddenField ID="hdtaskno" runat="server" />
    </ContentTemplate>
  </asp:UpdatePanel>
</asp:Content>
