<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="Transactions_EditEstimate" %>
<%@ Register Src="~/UserControls/UCHighriseEngineeringTreeview_ContextMenu.ascx" TagPrefix="uc" TagName="TaskTree" %>
<%@ Register Src="~/UserControls/UCHighriseEngineeringTreeview.ascx" TagPrefix="uc" TagName="Tree" %>
<%@ Register Src="~/UserControls/searchpopup.ascx" TagPrefix="uc" TagName="SearchPopup" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <asp:UpdatePanel ID="UpPnlEditEstimate" runat="server">
    <ContentTemplate>
      <h2>Edit estimate</h2>
      <div id="lblMessage" runat="server" visible="false"></div>
      <div id="lblErrMessage" runat="server" visible="false"></div>
      <asp:DropDownList ID="ddlProject" runat="server" AutoPostBack="true" />
      <a id="Image1" runat="server"></a>
      <asp:ImageButton ID="btnHelp" runat="server" AlternateText="Help" />
      <div id="divHelp" runat="server"></div>
      <uc:TaskTree ID="tvw" runat="server" />
      <div id="divTree" runat="server">
        <asp:Label ID="lblLibName" runat="server" />
        <uc:SearchPopup ID="SearchMaterialPopup" runat="server" />
        <uc:SearchPopup ID="SearchLabourPopup" runat="server" />
        <uc:SearchPopup ID="SearchEquipmentPopup" runat="server" />
        <uc:Tree ID="tvSelected" runat="server" />
      </div>
      <div id="divEditEstimate" runat="server">
        <asp:Label ID="lblNameHead" runat="server" />
        <asp:Label ID="lblName" runat="server" />
        <asp:DropDownList ID="ddlReason" runat="server" />
        <asp:TextBox ID="txtEstimateqty" runat="server" />
        <asp:TextBox ID="txtRemark" runat="server" />
      </div>
      <div id="divAddbutton" runat="server">
        <asp:Button ID="imgbtnAddTask" runat="server" Text="Add" />
      </div>
      <div id="divbuttons" runat="server">
        <asp:Button ID="imgbtnSave" runat="server" Text="Save" />
        <asp:Button ID="imgbtnRemove" runat="server" Text="Remove" />
      </div>
      <div id="divQC" runat="server">
        <div id="div1" runat="server">
          <asp:Button ID="imgbtnQCDelete" runat="server" Text="Remove quality check" />
        </div>
      </div>
      <input type="hidden" id="hdnSearchNodeTreeID" runat="server" value="-1" />
      <asp:HiddenField ID="hdTaskNo" runat="server" />
      <asp:HiddenField ID="hdTaskId" runat="server" />
      <asp:HiddenField ID="hdSelectedDummyNo" runat="server" />
      <asp:HiddenField ID="hdSearch" runat="server" />
      <asp:HiddenField ID="hdTreeID" runat="server" />
      <asp:HiddenField ID="hdNodePath" runat="server" />
      <asp:HiddenField ID="hdNodeSelected" runat="server" />
      <asp:HiddenField ID="hdnSelectedNodeNo" runat="server" />
      <asp:HiddenField ID="hdnNodeValuePath" runat="server" />
      <asp:HiddenField ID="hdnChildCount" runat="server" />
      <asp:HiddenField ID="hdnNodeType" runat="server" />
      <asp:HiddenField ID="hdLibNo" runat="server" />
      <asp:HiddenField ID="hdLibraryTreeScrollPosition" runat="server" />
      <asp:HiddenField ID="hdTaskTreeScrollPosition" runat="server" />
      <asp:HiddenField ID="HdIsPinned" runat="server" />
      <asp:HiddenField ID="HdSelectDropdownPinned" runat="server" />
      <asp:HiddenField ID="hdHelp" runat="server" />
      <asp:HiddenField ID="hdName" runat="server" />
    </ContentTemplate>
    <Triggers><asp:PostBackTrigger ControlID="tvw" /></Triggers>
  </asp:UpdatePanel>
  <asp:UpdateProgress ID="UpdateProEditEsti" runat="server" AssociatedUpdatePanelID="UpPnlEditEstimate">
    <ProgressTemplate>Please wait...</ProgressTemplate>
  </asp:UpdateProgress>
  <script type="text/javascript">
    function pageLoadSearch() { }
    function MaintainScrollPosition() { }
    function pageLoadSearchLibraryTree() { }
    function swal(o) { alert(o.text); }
  </script>
</asp:Content>
