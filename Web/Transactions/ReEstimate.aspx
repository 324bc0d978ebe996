<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="Transactions_ReEstimate" %>
<%@ Register Src="~/UserControls/UCHighriseEngineeringTreeview_ContextMenu.ascx" TagPrefix="uc" TagName="TaskTree" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <asp:UpdatePanel ID="UpPnlReestimate" runat="server">
    <ContentTemplate>
      <h2>Re-estimate</h2>
      <div id="lblSuccessMessage" runat="server" visible="false"></div>
      <div id="lblErrMessage" runat="server" visible="false"></div>
      <asp:DropDownList ID="ddlProject" runat="server" AutoPostBack="true" />
      <a id="Image1" runat="server"></a>
      <div id="divReEstimateTreeview" runat="server" visible="false">
        <uc:TaskTree ID="tvw" runat="server" />
      </div>
      <div id="divDetails" runat="server" visible="false">
        <asp:Label ID="lblTaskDetails" runat="server" />
        <asp:CheckBox ID="chkTask" runat="server" AutoPostBack="true" Text="Task library item" />
        <asp:DropDownList ID="ddlTask" runat="server" />
        <asp:RadioButtonList ID="rdolstReEstimateType" runat="server" AutoPostBack="true" RepeatDirection="Horizontal" />
        <asp:UpdatePanel ID="upSelectItem" runat="server">
          <ContentTemplate>
            <div id="divSelectItem" runat="server">
              <asp:Label ID="lblSelected" runat="server" />
              <asp:DropDownList ID="ddlItems" runat="server" />
            </div>
          </ContentTemplate>
        </asp:UpdatePanel>
        <asp:TextBox ID="txtRemark" runat="server" />
        <asp:CheckBox ID="chkAddMissingMaterial" runat="server" Text="Add Missing For All" />
        <asp:CheckBox ID="chkRemoveExtraMaterial" runat="server" Text="Remove Extra" />
        <asp:CheckBox ID="chkAllTasks" runat="server" Text="All tasks (started and completed too)" />
        <asp:CheckBox ID="chkProjwiseMatRate" runat="server" Text="Project-wise material rate" Visible="false" />
        <asp:Button ID="imgbtnReEstimateCost" runat="server" Text="Re-estimate cost" />
        <asp:Button ID="imgbtnReEstimateQty" runat="server" Text="Re-estimate quantity" />
      </div>
      <input type="hidden" id="hdnSearchNodeTreeID" runat="server" value="-1" />
      <asp:HiddenField ID="hdnNodeValuePath" runat="server" />
      <asp:HiddenField ID="hdnSelectedNodeNo" runat="server" />
      <asp:HiddenField ID="hdnSelectedNodeType" runat="server" />
      <input type="hidden" id="hdnSelectedNodeTreeID" runat="server" />
      <asp:HiddenField ID="hdnAllowReEstimateCompletedAndStartedTasks" runat="server" />
      <asp:HiddenField ID="hdLibraryTreeScrollPosition" runat="server" />
    </ContentTemplate>
    <Triggers><asp:PostBackTrigger ControlID="ddlProject" /></Triggers>
  </asp:UpdatePanel>
  <asp:UpdateProgress ID="UpdateProReestimate" runat="server" AssociatedUpdatePanelID="UpPnlReestimate">
    <ProgressTemplate>Please wait...</ProgressTemplate>
  </asp:UpdateProgress>
  <script type="text/javascript">
    function pageLoadSearch() { }
    function MaintainScrollPosition() { }
  </script>
</asp:Content>
