<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="Transactions_MergeDuplicates" %>
<%@ Register Src="~/UserControls/UCHighriseEngineeringTreeview.ascx" TagPrefix="uc" TagName="Tree" %>
<%@ Register Src="~/UserControls/searchpopup.ascx" TagPrefix="uc" TagName="SearchPopup" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <h2>Merge duplicates</h2>
  <asp:DropDownList ID="ddlLibrary" runat="server" />
  <asp:DropDownList ID="ddltype" runat="server" />
  <asp:LinkButton ID="lnkbtnsearch" runat="server" Text="Show" OnClick="lnkbtnsearch_Click" />
  <div>
    <uc:SearchPopup ID="SearchMaterialPopUp1" runat="server" />
    <uc:SearchPopup ID="SearchLabourPopUp1" runat="server" />
    <uc:SearchPopup ID="SearchTaskPopUp1" runat="server" />
    <uc:Tree ID="tvw" runat="server" />
  </div>
  <asp:LinkButton ID="btnlnkmerge" runat="server" Text="Merge" OnClick="btnlnkmerge_Click" />
  <div>
    <uc:SearchPopup ID="SearchMaterialPopUp2" runat="server" />
    <uc:SearchPopup ID="SearchLabourPopUp2" runat="server" />
    <uc:SearchPopup ID="SearchTaskPopUp2" runat="server" />
    <uc:Tree ID="tvw1" runat="server" />
  </div>
  <asp:HiddenField ID="hdMaterialNo" runat="server" />
  <asp:HiddenField ID="hdChildCount" runat="server" />
  <asp:HiddenField ID="hdNodeType" runat="server" />
  <asp:HiddenField ID="hdNodePath" runat="server" />
  <asp:HiddenField ID="hdSelectedNode" runat="server" />
  <asp:HiddenField ID="hdDocTypeID" runat="server" />
  <asp:HiddenField ID="hDDocType" runat="server" />
  <asp:HiddenField ID="hdFilePath" runat="server" />
  <asp:HiddenField ID="hdnNodeTypeToBeAddedOrUpdated" runat="server" />
  <asp:HiddenField ID="hdnAddNewOrUpdateMode" runat="server" />
  <asp:HiddenField ID="hdnTreeviewId" runat="server" />
  <asp:HiddenField ID="hdGroupMaterialNo" runat="server" />
  <asp:HiddenField ID="hdnSearchNodeTreeID" runat="server" Value="-1" />
  <asp:HiddenField ID="hdnodeno" runat="server" />
  <asp:HiddenField ID="hdnodetypeno" runat="server" />
  <asp:HiddenField ID="hdnodeno1" runat="server" />
  <asp:HiddenField ID="hdnodetypeno1" runat="server" />
  <script type="text/javascript">
    function pageLoadSearch() { }
    function MaintainScrollPosition() { }
    function swal(o) { alert(o.text); }
  </script>
</asp:Content>
