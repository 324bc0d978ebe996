<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="MIS_MisHome" EnableEventValidation="false" %>
<%@ Register Src="~/UserControls/WbsTreePopUpQC.ascx" TagPrefix="uc" TagName="WbsTree" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <h2>MIS</h2>
  <div id="lblSuccessMsg" runat="server"></div>
  <div id="lblErrorMsg" runat="server"></div>
  <asp:DropDownList ID="ddlProject" runat="server" onchange="document.getElementById('<%= hdProjectId.ClientID %>').value = this.value;" />
  <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="ddlProject" InitialValue="0" ErrorMessage="Select project" />
  <asp:UpdatePanel ID="upWBS" runat="server">
    <ContentTemplate>
      <asp:ImageButton ID="imgbtnWBSFilter" runat="server" AlternateText="WBS" CausesValidation="false" />
      <asp:Label ID="lblWBSFilterInfo" runat="server" />
      <uc:WbsTree ID="WbsTreePopUpQC1" runat="server" />
      <asp:HiddenField ID="hdProjectId" runat="server" />
      <asp:HiddenField ID="hdnWBSFilterInfo" runat="server" />
      <asp:HiddenField ID="hdTreeId" runat="server" />
      <asp:HiddenField ID="hd_TreeName" runat="server" />
      <asp:HiddenField ID="hdLibNo" runat="server" />
    </ContentTemplate>
  </asp:UpdatePanel>
  <script type="text/javascript">
    PageMethods.getProjectListByName(function (json) {
      var list = document.getElementById('<%= ddlProject.ClientID %>'), rows = JSON.parse(json);
      list.options.length = 0; list.options.add(new Option('--Select project--', '0'));
      for (var i = 0; i < rows.length; i++) list.options.add(new Option(rows[i].ProjNM, rows[i].ProjNo));
    });
  </script>
</asp:Content>
