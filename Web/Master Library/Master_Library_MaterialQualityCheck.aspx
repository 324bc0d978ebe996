<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="Master_Library_MaterialQualityCheck" %>
<%@ Register Src="~/UserControls/UCHighriseEngineeringTreeview.ascx" TagPrefix="uc" TagName="Tree" %>
<%@ Register Src="~/UserControls/searchpopup.ascx" TagPrefix="uc" TagName="SearchPopup" %>
<%@ Register Src="~/UserControls/Pager.ascx" TagPrefix="uc" TagName="Pager" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <h2>Material quality checks</h2>
  <asp:DropDownList ID="ddlLibrary" runat="server" AutoPostBack="true" />
  <a id="Image1" runat="server"></a>
  <uc:SearchPopup ID="SearchMaterialPopUp" runat="server" />
  <a id="imgbtnSearch" runat="server"></a>
  <uc:Tree ID="tvw" runat="server" />
  <asp:UpdatePanel ID="UpPnlMatQuaChk" runat="server">
    <ContentTemplate>
      <span id="lblMessage" runat="server" visible="false"></span>
      <span id="icobtnAdd" runat="server"></span>
      <asp:Button ID="btnAdd" runat="server" Text="Add" />
      <asp:CheckBox ID="chkDeleted" runat="server" AutoPostBack="true" Text="Show deleted" />
      <span id="lblGroupMessage" runat="server" visible="false"></span>
      <div id="divAddGroup" runat="server" visible="false">
        <asp:Label ID="lblMaterialHead" runat="server" />
        <asp:Button ID="backBtn" runat="server" Text="Back" />
        <asp:TextBox ID="txtTestName" runat="server" />
        <asp:TextBox ID="txtTestDes" runat="server" />
        <asp:TextBox ID="txtGoodMax" runat="server" />
        <asp:TextBox ID="txtGoodMin" runat="server" />
        <asp:DropDownList ID="ddlUnit" runat="server" />
        <asp:TextBox ID="txtModerateMax" runat="server" />
        <asp:TextBox ID="txtModerateMin" runat="server" />
        <asp:TextBox ID="txtBad" runat="server" />
        <asp:TextBox ID="txtstatus" runat="server" />
        <asp:Button ID="imgbtnSaveMaterial" runat="server" Text="Save" />
        <asp:Button ID="imgbtnReset" runat="server" Text="Reset" />
      </div>
      <div id="divGrid" runat="server">
        <uc:Pager ID="GridViewPager1" runat="server" />
        <asp:GridView ID="gvMaterialQuality" runat="server" AutoGenerateColumns="false">
          <Columns>
            <asp:TemplateField>
              <ItemTemplate>
                <asp:Label ID="lblTestId" runat="server" Text='<%# Eval("Test_Id") %>' />
                <asp:Label ID="lblTestName" runat="server" Text='<%# Eval("Test_Name") %>' />
                <asp:Label ID="lblTestDescription" runat="server" Text='<%# Eval("Test_Desc") %>' />
                <asp:Label ID="lblUnitNo" runat="server" Text='<%# Eval("Unit_No") %>' />
                <asp:Label ID="lblGoodMax" runat="server" Text='<%# Eval("Good_Max") %>' />
                <asp:Label ID="lblGoodMin" runat="server" Text='<%# Eval("Good_Min") %>' />
                <asp:Label ID="lblModMax" runat="server" Text='<%# Eval("Moderate_Max") %>' />
                <asp:Label ID="lblModMin" runat="server" Text='<%# Eval("Moderate_Min") %>' />
                <asp:Label ID="lblStatus" runat="server" Text='<%# Eval("Status") %>' />
                <asp:LinkButton ID="lnkEdit" runat="server" CommandName="Edit" Text="Edit" />
                <asp:LinkButton ID="lnkDelete" runat="server" CommandName="Delete" Text="Delete" />
              </ItemTemplate>
            </asp:TemplateField>
          </Columns>
        </asp:GridView>
      </div>
      <asp:HiddenField ID="hdTestId" runat="server" />
      <asp:HiddenField ID="hdLibId" runat="server" />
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
      <asp:HiddenField ID="hdSearchPageType" runat="server" />
      <asp:HiddenField ID="hdnSearchNodeTreeID" runat="server" Value="-1" />
      <asp:HiddenField ID="hdLibraryTreeScrollPosition" runat="server" />
    </ContentTemplate>
  </asp:UpdatePanel>
  <asp:UpdateProgress ID="UpdateProMatQuaChk" runat="server" AssociatedUpdatePanelID="UpPnlMatQuaChk"><ProgressTemplate>...</ProgressTemplate></asp:UpdateProgress>
  <script type="text/javascript">
    function pageLoadSearchLibraryTree() { }
    function MaintainScrollPosition() { }
  </script>
</asp:Content>
