<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="QC_addQCTrigger" EnableEventValidation="false" %>
<%@ Register Src="~/UserControls/WbsTreePopUpQC.ascx" TagPrefix="uc" TagName="WbsTreePopUpQC" %>
<%@ Register Src="~/UserControls/Pager.ascx" TagPrefix="uc" TagName="Pager" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <h2>Add QC trigger</h2>
  <div id="lblSuccessMsg" runat="server" style="display:none"></div>
  <div id="lblErrorMsg" runat="server"></div>
  <asp:DropDownList ID="ddlProject" runat="server" />
  <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="ddlProject" InitialValue="0" ErrorMessage="Select project" ValidationGroup="Add" />
  <asp:DropDownList ID="ddlQcTriggerType" runat="server">
    <asp:ListItem Value="0" Text="Select" />
    <asp:ListItem Value="1" Text="Task" />
    <asp:ListItem Value="2" Text="Labour" />
  </asp:DropDownList>
  <asp:RequiredFieldValidator ID="RequiredFieldValidator2" runat="server" ControlToValidate="ddlQcTriggerType" InitialValue="0" ErrorMessage="Select trigger type" ValidationGroup="Add" />
  <asp:DropDownList ID="ddlAlltask" runat="server" />
  <asp:DropDownList ID="ddlManualTaskCategory" runat="server" />
  <asp:DropDownList ID="ddlManualLabourTask" runat="server" />
  <asp:DropDownList ID="ddlQcList" runat="server" />
  <asp:RequiredFieldValidator ID="RequiredFieldValidator4" runat="server" ControlToValidate="ddlQcList" InitialValue="Select" ErrorMessage="Select QC list" ValidationGroup="Save" />
  <asp:DropDownList ID="ddlSpotList" runat="server" />
  <asp:RequiredFieldValidator ID="RequiredFieldValidator6" runat="server" ControlToValidate="ddlSpotList" InitialValue="Select" ErrorMessage="Select spot list" ValidationGroup="Save" />
  <asp:TextBox ID="txtQCDate" runat="server" />
  <asp:RegularExpressionValidator ID="RegularExpressionValidator4" runat="server" ControlToValidate="txtQCDate" ValidationExpression="\d{1,2}/\d{1,2}/\d{4}.*" ErrorMessage="Invalid date" ValidationGroup="Save" />
  <asp:DropDownList ID="ddlcheckedby" runat="server" />
  <asp:RequiredFieldValidator ID="RequiredFieldValidator7" runat="server" ControlToValidate="ddlcheckedby" ErrorMessage="Select checked by" ValidationGroup="Save" />
  <asp:DropDownList ID="ddlApprovedby" runat="server" />
  <asp:RequiredFieldValidator ID="RequiredFieldValidator8" runat="server" ControlToValidate="ddlApprovedby" ErrorMessage="Select approved by" ValidationGroup="Save" />
  <asp:UpdatePanel ID="upWBS" runat="server">
    <ContentTemplate>
      <asp:Label ID="lblWBSFilterInfo" runat="server" />
      <asp:ImageButton ID="imgbtnWBSFilter" runat="server" AlternateText="WBS filter" />
      <uc:WbsTreePopUpQC ID="WbsTreePopUpQC1" runat="server" />
    </ContentTemplate>
  </asp:UpdatePanel>
  <asp:DropDownList ID="ddlTaskCategory" runat="server" />
  <asp:DropDownList ID="ddlTask" runat="server" />
  <asp:DropDownList ID="ddlLabourCategory" runat="server" />
  <asp:RequiredFieldValidator ID="RequiredFieldValidator11" runat="server" ControlToValidate="LabourList" ErrorMessage="Select labour" ValidationGroup="Labour" />
  <select id="LabourList" runat="server" multiple="true"></select>
  <asp:TextBox ID="txtDueDays" runat="server" />
  <asp:TextBox ID="txttreeid" runat="server" />
  <asp:RequiredFieldValidator ID="RequiredFieldValidator9" runat="server" ControlToValidate="txtDueDays" ErrorMessage="Enter due days" ValidationGroup="Save" />
  <asp:CompareValidator ID="CompareValidator1" runat="server" ControlToValidate="txtDueDays" Operator="DataTypeCheck" Type="Integer" ErrorMessage="Due days must be a number" ValidationGroup="Save" />
  <asp:TextBox ID="txtExpiryDays" runat="server" />
  <asp:RequiredFieldValidator ID="RequiredFieldValidator10" runat="server" ControlToValidate="txtExpiryDays" ErrorMessage="Enter expiry days" ValidationGroup="Save" />
  <asp:CompareValidator ID="CompareValidator2" runat="server" ControlToValidate="txtExpiryDays" Operator="DataTypeCheck" Type="Integer" ErrorMessage="Expiry days must be a number" ValidationGroup="Save" />
  <asp:TextBox ID="txtRemark" runat="server" />
  <asp:Button ID="imgbtnAdd" runat="server" Text="Show" ValidationGroup="Add" />
  <asp:UpdatePanel ID="upQCSection" runat="server">
    <ContentTemplate>
      <div id="divGrid" runat="server">
        <div id="ForTask" runat="server">
          <asp:GridView ID="gvQcTaskData" runat="server" AutoGenerateColumns="false">
            <Columns>
              <asp:TemplateField HeaderText="Task">
                <ItemTemplate>
                  <asp:CheckBox ID="chkTask" runat="server" />
                  <asp:HiddenField ID="hdtaskno" runat="server" Value='<%# Eval("Task_No") %>' />
                  <asp:HiddenField ID="hdLibTaskNo" runat="server" Value='<%# Eval("Lib_Task_No") %>' />
                  <asp:Label ID="lbltasknm" runat="server" Text='<%# Eval("TaskNm") %>' />
                </ItemTemplate>
              </asp:TemplateField>
              <asp:BoundField DataField="QcListName" HeaderText="QC list" />
              <asp:BoundField DataField="SpotListname" HeaderText="Spot list" />
              <asp:BoundField DataField="CheckedBy" HeaderText="Checked by" />
              <asp:BoundField DataField="ApprovedBy" HeaderText="Approved by" />
              <asp:BoundField DataField="DueDays" HeaderText="Due days" />
              <asp:BoundField DataField="ExpiryDays" HeaderText="Expiry days" />
            </Columns>
          </asp:GridView>
        </div>
        <div id="ForLabour" runat="server">
          <asp:GridView ID="gvQcLabourData" runat="server" AutoGenerateColumns="false">
            <Columns>
              <asp:TemplateField HeaderText="Task">
                <ItemTemplate>
                  <asp:CheckBox ID="chkTask" runat="server" />
                  <asp:HiddenField ID="hdtaskno" runat="server" Value='<%# Eval("Task_No") %>' />
                  <asp:HiddenField ID="hdLibTaskNo" runat="server" Value='<%# Eval("Lib_Task_No") %>' />
                </ItemTemplate>
              </asp:TemplateField>
              <asp:BoundField DataField="TaskNm" HeaderText="Task" />
              <asp:BoundField DataField="Labour_Name" HeaderText="Labour" />
              <asp:BoundField DataField="QcListName" HeaderText="QC list" />
              <asp:BoundField DataField="SpotListname" HeaderText="Spot list" />
              <asp:BoundField DataField="CheckedBy" HeaderText="Checked by" />
              <asp:BoundField DataField="ApprovedBy" HeaderText="Approved by" />
              <asp:BoundField DataField="DueDays" HeaderText="Due days" />
              <asp:BoundField DataField="ExpiryDays" HeaderText="Expiry days" />
            </Columns>
          </asp:GridView>
        </div>
        <div id="ForManual" runat="server">
          <asp:GridView ID="gvManualLabourData" runat="server" AutoGenerateColumns="false">
            <Columns>
              <asp:TemplateField HeaderText="Task">
                <ItemTemplate>
                  <asp:CheckBox ID="chkTask" runat="server" />
                  <asp:HiddenField ID="hdQCT_Id" runat="server" Value='<%# Eval("QCT_Id") %>' />
                  <asp:HiddenField ID="hdtaskno" runat="server" Value='<%# Eval("Task_No") %>' />
                  <asp:HiddenField ID="hdQctype" runat="server" Value='<%# Eval("QCT_Type_No") %>' />
                  <asp:HiddenField ID="hdQCT_Type_Id" runat="server" Value='<%# Eval("QCT_Type_Id") %>' />
                  <asp:HiddenField ID="hdQCItem_Id" runat="server" Value='<%# Eval("QCItem_Id") %>' />
                  <asp:HiddenField ID="hdSpotItem_Id" runat="server" Value='<%# Eval("SpotItem_Id") %>' />
                  <asp:HiddenField ID="hdCheckedBy" runat="server" Value='<%# Eval("AssignTo_UCatId_Check") %>' />
                  <asp:HiddenField ID="hdApprovedBy" runat="server" Value='<%# Eval("AssignTo_UCatId_App") %>' />
                  <asp:HiddenField ID="hdQCT_Type_No" runat="server" Value='<%# Eval("QCT_Type_No") %>' />
                  <asp:Label ID="lbltasknm" runat="server" Text='<%# Eval("TaskNm") %>' />
                </ItemTemplate>
              </asp:TemplateField>
              <asp:TemplateField HeaderText="Spot list">
                <ItemTemplate><asp:Label ID="lblSpotListName" runat="server" Text='<%# Eval("SpotList_Name") %>' /></ItemTemplate>
              </asp:TemplateField>
              <asp:BoundField DataField="QC_Item_Name" HeaderText="Quality check" />
              <asp:BoundField DataField="Spot_Item_Name" HeaderText="Spot" />
              <asp:BoundField DataField="Cat_Name1" HeaderText="Checked by" />
              <asp:BoundField DataField="Cat_Name2" HeaderText="Approved by" />
              <asp:TemplateField HeaderText="Due days">
                <ItemTemplate><asp:Label ID="lblDueDays" runat="server" Text='<%# Eval("Due_Days") %>' /></ItemTemplate>
              </asp:TemplateField>
              <asp:TemplateField HeaderText="Expiry days">
                <ItemTemplate><asp:Label ID="lblExpiryDays" runat="server" Text='<%# Eval("Expiry_in_Days") %>' /></ItemTemplate>
              </asp:TemplateField>
            </Columns>
          </asp:GridView>
        </div>
      </div>
      <uc:Pager ID="GridViewPager" runat="server" />
      <asp:Button ID="btnSaveTask" runat="server" Text="Save" ValidationGroup="Save" />
    </ContentTemplate>
  </asp:UpdatePanel>
  <asp:HiddenField ID="hdQcType" runat="server" />
  <asp:HiddenField ID="hdProjectId" runat="server" Value="0" />
  <asp:HiddenField ID="hdnWBSFilterInfo" runat="server" Value="-1" />
  <asp:HiddenField ID="hdTreeId" runat="server" />
  <asp:HiddenField ID="hd_TreeName" runat="server" />
  <asp:HiddenField ID="hdLibNo" runat="server" Value="0" />
  <asp:HiddenField ID="hdnSearchList" runat="server" Value="-1" />
  <asp:HiddenField ID="hdQcTriggerType" runat="server" Value="0" />
  <asp:HiddenField ID="hdQcList" runat="server" Value="0" />
  <asp:HiddenField ID="hdSpotList" runat="server" Value="0" />
  <asp:HiddenField ID="hdCheckedBy" runat="server" Value="0" />
  <asp:HiddenField ID="hdApprovedBy" runat="server" Value="0" />
  <asp:HiddenField ID="hdTask" runat="server" Value="0" />
  <asp:HiddenField ID="hdTaCategory" runat="server" Value="0" />
  <asp:HiddenField ID="hdLabourCategory" runat="server" Value="0" />
  <asp:HiddenField ID="hd_Labour" runat="server" Value="0" />
  <asp:HiddenField ID="hd_QcListName" runat="server" />
  <asp:HiddenField ID="hd_SpotListName" runat="server" />
  <asp:HiddenField ID="hd_CheckedByName" runat="server" />
  <asp:HiddenField ID="hd_ApprovedByName" runat="server" />
  <script type="text/javascript">
    function MsgBox(type, msg) { alert(msg); }
  </script>
</asp:Content>
