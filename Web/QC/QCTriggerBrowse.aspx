<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="QC_QCTriggerBrowse" EnableEventValidation="false" %>
<%@ Register Src="~/UserControls/WbsTreePopUpQC.ascx" TagPrefix="uc" TagName="WbsTreePopUpQC" %>
<%@ Register Src="~/UserControls/Pager.ascx" TagPrefix="uc" TagName="Pager" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <h2>QC trigger browse</h2>
  <div id="lblSuccessMsg" runat="server" style="display:none"></div>
  <asp:UpdatePanel ID="upMessage" runat="server"><ContentTemplate><div id="lblErrorMsg" runat="server"></div></ContentTemplate></asp:UpdatePanel>
  <asp:DropDownList ID="ddlProject" runat="server" onchange="projectChanged(true)" />
  <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="ddlProject" InitialValue="0" ErrorMessage="Select project" ValidationGroup="Browse" />
  <asp:DropDownList ID="ddlQcTriggerType" runat="server" onchange="pick(this, 'hdQcTriggerType'); projectChanged(false)">
    <asp:ListItem Value="0" Text="All" />
    <asp:ListItem Value="1" Text="Task" />
    <asp:ListItem Value="2" Text="Labour" />
  </asp:DropDownList>
  <asp:UpdatePanel ID="upWBS" runat="server">
    <ContentTemplate>
      <asp:Label ID="lblWBSFilterInfo" runat="server" />
      <asp:ImageButton ID="imgbtnWBSFilter" runat="server" AlternateText="WBS filter" />
      <uc:WbsTreePopUpQC ID="WbsTreePopUpQC1" runat="server" />
      <asp:HiddenField ID="hdTreeId" runat="server" />
      <asp:HiddenField ID="hd_TreeName" runat="server" />
    </ContentTemplate>
  </asp:UpdatePanel>
  <asp:DropDownList ID="ddlAlltask" runat="server" onchange="pick(this, 'hdTask')" />
  <asp:DropDownList ID="ddlManualTaskCategory" runat="server" onchange="pick(this, 'hdTaCategory'); categoryChanged()" />
  <asp:DropDownList ID="ddlLabourLibTask" runat="server" onchange="pick(this, 'hdLibLabourTask'); libTaskChanged()" />
  <asp:DropDownList ID="ddlQcList" runat="server" onchange="pick(this, 'hdQcList')" />
  <asp:DropDownList ID="ddlSpotList" runat="server" onchange="pick(this, 'hdSpotList')" />
  <asp:DropDownList ID="ddlcheckedby" runat="server" onchange="pick(this, 'hdCheckedBy')" />
  <asp:DropDownList ID="ddlApprovedby" runat="server" onchange="pick(this, 'hdApprovedBy')" />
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
  <asp:DropDownList ID="DropDownList1" runat="server" onchange="pick(this, 'hdCopyTriggerProjectId')" />
  <asp:RequiredFieldValidator ID="RequiredFieldValidator2" runat="server" ControlToValidate="DropDownList1" InitialValue="0" ErrorMessage="Select project" ValidationGroup="Copy" />
  <asp:UpdatePanel ID="UpdatePanel1" runat="server">
    <ContentTemplate>
      <asp:Label ID="lblWBSFilterInfo1" runat="server" />
      <asp:ImageButton ID="img_btnWBSFilterForCopyQCTrigger" runat="server" AlternateText="WBS filter" />
      <uc:WbsTreePopUpQC ID="WbsTreePopUpQC2" runat="server" />
      <asp:HiddenField ID="hdCopyQCTreeId" runat="server" />
      <asp:HiddenField ID="hdCopyQCTreeName" runat="server" />
      <input type="button" value="Copy triggers" onclick="copyTriggers()" />
    </ContentTemplate>
  </asp:UpdatePanel>
  <asp:HiddenField ID="hdQcTriggerType" runat="server" Value="0" />
  <asp:HiddenField ID="hdProjectId" runat="server" Value="0" />
  <asp:HiddenField ID="hdCopyTriggerProjectId" runat="server" Value="0" />
  <asp:HiddenField ID="hdnWBSFilterInfo" runat="server" Value="-1" />
  <asp:HiddenField ID="hdnWBSFilterInfoCopyTrigger" runat="server" Value="-1" />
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
    function el(strId) { return document.getElementById('ctl00_contentMain_' + strId); }
    // Fills a list from a page method's JSON rows (value, text columns) and chooses the value its hidden field keeps.
    function fill(strList, json, strValue, strText, strHidden) {
      var list = el(strList), rows = JSON.parse(json);
      list.options.length = 0;
      list.options.add(new Option('--Select--', '0'));
      for (var i = 0; i < rows.length; i++) list.options.add(new Option(rows[i][strText], rows[i][strValue]));
      list.value = el(strHidden).value;
      if (list.selectedIndex < 0) list.selectedIndex = 0;
    }
    function pick(list, strHidden) { el(strHidden).value = list.value; }
    // The category, library task/labour and task lists follow the project and trigger type (1 task, 2 labour).
    function projectChanged(blnPicked) {
      if (blnPicked) pick(el('ddlProject'), 'hdProjectId');
      var intProject = +el('hdProjectId').value;
      PageMethods.GetQcTaskCategory(intProject, +el('hdQcTriggerType').value, 0, function (json) { fill('ddlManualTaskCategory', json, 'Category_Id', 'Category_Name', 'hdTaCategory'); categoryChanged(); });
      PageMethods.GetQCApprover_Checker(intProject, 1, function (json) { fill('ddlcheckedby', json, 'UCat_Id', 'UCat_Name', 'hdCheckedBy'); });
      PageMethods.GetQCApprover_Checker(intProject, 2, function (json) { fill('ddlApprovedby', json, 'UCat_Id', 'UCat_Name', 'hdApprovedBy'); });
    }
    function categoryChanged() {
      PageMethods.GetQcTaskLibByCategory(+el('hdTaCategory').value, +el('hdQcTriggerType').value, function (json) { fill('ddlLabourLibTask', json, 'Lib_Labour_Task_Id', 'Lib_labTaskName', 'hdLibLabourTask'); libTaskChanged(); });
    }
    function libTaskChanged() {
      PageMethods.GetQcTask(+el('hdQcTriggerType').value, +el('hdLibLabourTask').value, function (json) {
        var rows = JSON.parse(json), arrKept = [];
        for (var i = 0; i < rows.length; i++) if (String(rows[i].Project_Id) == el('hdProjectId').value) arrKept.push(rows[i]);
        fill('ddlAlltask', JSON.stringify(arrKept), 'Task_No', 'TaskNm', 'hdTask');
      });
    }
    // Copies the triggers under the chosen WBS node to the tasks under the WBS node chosen in the other project.
    function copyTriggers() {
      PageMethods.SaveQCData({ Project_Id: +el('hdProjectId').value, TreeId: el('hdTreeId').value, ToProject_Id: +el('hdCopyTriggerProjectId').value,
                               ToTreeId: el('hdCopyQCTreeId').value, LibLabourTask: +el('hdLibLabourTask').value }, function (json) {
        var result = JSON.parse(json);
        if (result.Result == 'Success') MsgBox('success', 'Copied Sucessfully'); else MsgBox('error', result.ErrorDesc);
      });
    }
    PageMethods.getProjectListByName(function (json) {
      fill('ddlProject', json, 'ProjNo', 'ProjNM', 'hdProjectId');
      fill('DropDownList1', json, 'ProjNo', 'ProjNM', 'hdCopyTriggerProjectId');
      if (el('hdProjectId').value != '0') projectChanged(false);
    });
    PageMethods.GetAllQcList(function (json) { fill('ddlQcList', json, 'QCList_Id', 'QCL_Name', 'hdQcList'); });
    PageMethods.GetAllSpotList(function (json) { fill('ddlSpotList', json, 'SpotList_Id', 'Spot_Name', 'hdSpotList'); });
  </script>
</asp:Content>
