<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="QC_QCTriggerBrowse" EnableEventValidation="false" %>
<%@ Register Src="~/UserControls/WbsTreePopUpQC.ascx" TagPrefix="uc" TagName="WbsTreePopUpQC" %>
<%@ Register Src="~/UserControls/Pager.ascx" TagPrefix="uc" TagName="Pager" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <h2>QC trigger browse</h2>
  <div id="lblSuccessMsg" runat="server" style="display:none"></div>
  <div id="lblErrorMsg" runat="server"></div>
  <asp:DropDownList ID="ddlProject" runat="server" />
  <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="ddlProject" InitialValue="0" ErrorMessage="Select project" ValidationGroup="Browse" />
  <asp:DropDownList ID="ddlQcTriggerType" runat="server">
    <asp:ListItem Value="0" Text="All" />
    <asp:ListItem Value="1" Text="Task" />
    <asp:ListItem Value="2" Text="Labour" />
  </asp:DropDownList>
  <asp:UpdatePanel ID="upWBS" runat="server">
    <ContentTemplate>
      <asp:Label ID="lblWBSFilterInfo" runat="server" />
      <asp:ImageButton ID="imgbtnWBSFilter" runat="server" AlternateText="WBS filter" />
      <uc:WbsTreePopUpQC ID="WbsTreePopUpQC1" runat="server" />
    </ContentTemplate>
  </asp:UpdatePanel>
  <asp:DropDownList ID="ddlAlltask" runat="server" />
  <asp:DropDownList ID="ddlManualTaskCategory" runat="server" />
  <asp:DropDownList ID="ddlLabourLibTask" runat="server" />
  <asp:DropDownList ID="ddlQcList" runat="server" />
  <asp:DropDownList ID="ddlSpotList" runat="server" />
  <asp:DropDownList ID="ddlcheckedby" runat="server" />
  <asp:DropDownList ID="ddlApprovedby" runat="server" />
  <asp:CheckBox ID="ChkAllDetails" runat="server" AutoPostBack="true" Text="All details" />
  <asp:Button ID="imgbtnRefresh" runat="server" Text="Refresh" ValidationGroup="Browse" />
  <asp:UpdatePanel ID="upQCSection" runat="server">
    <ContentTemplate>
      <asp:Label ID="lblRecordCount" runat="server" />
      <asp:Button ID="imgbtnExportToExcel" runat="server" Text="Export to Excel" />
      <asp:Button ID="btnDelete" runat="server" Text="Delete" />
      <div id="divGrid" runat="server">
        <asp:GridView ID="gvQcTriggerBrowse" runat="server" AutoGenerateColumns="false">
          <Columns>
            <asp:TemplateField>
              <ItemTemplate>
                <asp:CheckBox ID="chkTask" runat="server" />
                <asp:HiddenField ID="hdQCT_Id" runat="server" Value='<%# Eval("QCT_Id") %>' />
              </ItemTemplate>
            </asp:TemplateField>
            <asp:BoundField DataField="ROW_NUM" HeaderText="Sr No." />
            <asp:BoundField DataField="Lib_labTaskName" HeaderText="Labour/Lib.Task" />
            <asp:BoundField DataField="TaskNm" HeaderText="Task" />
            <asp:BoundField DataField="QCL_Name" HeaderText="QcList" />
            <asp:BoundField DataField="Spot_Name" HeaderText="SpotList" />
            <asp:BoundField DataField="Cat_Name1" HeaderText="Checked By" />
            <asp:BoundField DataField="Cat_Name2" HeaderText="Approved By" />
            <asp:BoundField DataField="Due_Days" HeaderText="Due Days" />
            <asp:BoundField DataField="Expiry_in_Days" HeaderText="Expiry(In Days)" />
          </Columns>
        </asp:GridView>
      </div>
      <uc:Pager ID="GridViewPager" runat="server" />
    </ContentTemplate>
  </asp:UpdatePanel>
  <asp:UpdatePanel ID="UpdatePanel1" runat="server">
    <ContentTemplate>
      <asp:DropDownList ID="DropDownList1" runat="server" />
      <asp:RequiredFieldValidator ID="RequiredFieldValidator2" runat="server" ControlToValidate="DropDownList1" InitialValue="0" ErrorMessage="Select project" ValidationGroup="Copy" />
      <asp:Label ID="lblWBSFilterInfo1" runat="server" />
      <asp:ImageButton ID="img_btnWBSFilterForCopyQCTrigger" runat="server" AlternateText="WBS filter" />
      <uc:WbsTreePopUpQC ID="WbsTreePopUpQC2" runat="server" />
    </ContentTemplate>
  </asp:UpdatePanel>
  <asp:HiddenField ID="hdQcTriggerType" runat="server" Value="0" />
  <asp:HiddenField ID="hdProjectId" runat="server" Value="0" />
  <asp:HiddenField ID="hdCopyTriggerProjectId" runat="server" Value="0" />
  <asp:HiddenField ID="hdnWBSFilterInfo" runat="server" Value="-1" />
  <asp:HiddenField ID="hdnWBSFilterInfoCopyTrigger" runat="server" Value="-1" />
  <asp:HiddenField ID="hdTreeId" runat="server" />
  <asp:HiddenField ID="hd_TreeName" runat="server" />
  <asp:HiddenField ID="hdCopyQCTreeId" runat="server" />
  <asp:HiddenField ID="hdCopyQCTreeName" runat="server" />
  <asp:HiddenField ID="hdLibNo" runat="server" Value="0" />
  <asp:HiddenField ID="hdQcList" runat="server" Value="0" />
  <asp:HiddenField ID="hdSpotList" runat="server" Value="0" />
  <asp:HiddenField ID="hdCheckedBy" runat="server" Value="0" />
  <asp:HiddenField ID="hdApprovedBy" runat="server" Value="0" />
  <asp:HiddenField ID="hdTask" runat="server" Value="0" />
  <asp:HiddenField ID="hdTaCategory" runat="server" Value="0" />
  <asp:HiddenField ID="hdLibLabourTask" runat="server" Value="0" />
  <asp:HiddenField ID="hdnSearchList" runat="server" Value="-1" />
  <asp:HiddenField ID="hdnSearchListCopyTrigger" runat="server" Value="-1" />
  <script type="text/javascript">
    function MsgBox(type, msg) { alert(msg); }
  </script>
</asp:Content>
