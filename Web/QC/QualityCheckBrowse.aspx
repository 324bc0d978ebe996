<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="QC_QualityCheckBrowse" EnableEventValidation="false" %>
<%@ Register Src="~/UserControls/Pager.ascx" TagPrefix="uc" TagName="Pager" %>
<%@ Register Src="~/UserControls/FileAttachment.ascx" TagPrefix="uc" TagName="FileAttachment" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <h2>Quality check browse</h2>
  <div id="lblSuccessMsg" runat="server" style="display:none"></div>
  <div id="lblErrorMsg" runat="server"></div>
  <asp:DropDownList ID="ddlProject" runat="server" onchange="pick(this, 'hdProjectId'); projectChanged()" />
  <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="ddlProject" InitialValue="0" ErrorMessage="Select project" ValidationGroup="Browse" />
  <asp:DropDownList ID="ddlQcTriggerType" runat="server" onchange="pick(this, 'hdQcTriggerType'); projectChanged()">
    <asp:ListItem Value="0" Text="All" />
    <asp:ListItem Value="1" Text="Task" />
    <asp:ListItem Value="2" Text="Labour" />
  </asp:DropDownList>
  <asp:DropDownList ID="ddlManualTaskCategory" runat="server" onchange="pick(this, 'hdTaCategory'); categoryChanged()" />
  <asp:DropDownList ID="ddlLabourLibTask" runat="server" onchange="pick(this, 'hdLibLabourTask')" />
  <asp:DropDownList ID="ddlQcList" runat="server" onchange="pick(this, 'hdQcList')" />
  <asp:DropDownList ID="ddlSpotList" runat="server" onchange="pick(this, 'hdSpotList')" />
  <select id="TaskStatus" runat="server" multiple="true" onchange="statusChanged()">
    <option value="1">Tentative</option>
    <option value="2">Normal</option>
    <option value="3">Confirm</option>
    <option value="4">Started</option>
    <option value="5">Completed</option>
  </select>
  <asp:RequiredFieldValidator ID="RequiredFieldValidator4" runat="server" ControlToValidate="ddlQcStatus" ErrorMessage="Select status" ValidationGroup="Browse" />
  <asp:CheckBox ID="ChkRework" runat="server" Text="Rework" />
  <asp:DropDownList ID="QCStagesStatus" runat="server" />
  <asp:TextBox ID="txtFromDate" runat="server" />
  <asp:RegularExpressionValidator ID="RegularExpressionValidator1" runat="server" ControlToValidate="txtFromDate" ValidationExpression="\d{1,2}/\d{1,2}/\d{4}" ErrorMessage="Invalid from date" ValidationGroup="Browse" />
  <asp:CompareValidator ID="RegExDateCompare" runat="server" ControlToValidate="txtToDate" ControlToCompare="txtFromDate" Operator="GreaterThanEqual" Type="Date" ErrorMessage="To date must not be before from date" ValidationGroup="Browse" />
  <asp:RequiredFieldValidator ID="RequiredFieldValidator2" runat="server" ControlToValidate="txtFromDate" ErrorMessage="Enter from date" ValidationGroup="Browse" />
  <asp:TextBox ID="txtToDate" runat="server" />
  <asp:RegularExpressionValidator ID="RegularExpressionValidator2" runat="server" ControlToValidate="txtToDate" ValidationExpression="\d{1,2}/\d{1,2}/\d{4}" ErrorMessage="Invalid to date" ValidationGroup="Browse" />
  <asp:RequiredFieldValidator ID="RequiredFieldValidator3" runat="server" ControlToValidate="txtToDate" ErrorMessage="Enter to date" ValidationGroup="Browse" />
  <asp:DropDownList ID="ddlQcStatus" runat="server">
    <asp:ListItem Value="0" Text="New" />
    <asp:ListItem Value="1" Text="Pending" />
    <asp:ListItem Value="2" Text="Checked" />
    <asp:ListItem Value="3" Text="Approved" />
    <asp:ListItem Value="4" Text="Rework" />
  </asp:DropDownList>
  <asp:Button ID="imgbtnRefresh" runat="server" Text="Refresh" ValidationGroup="Browse" />
  <asp:UpdatePanel ID="upQCSection" runat="server">
    <ContentTemplate>
      <asp:Label ID="lblRecordCount" runat="server" />
      <asp:Button ID="imgbtnExportToExcel" runat="server" Text="Export to Excel" />
      <asp:Button ID="imgbtnPrint" runat="server" Text="Print" OnClientClick="printReport(); return false;" />
      <div id="divGrid" runat="server">
        <asp:GridView ID="gvQcBrowse" runat="server" AutoGenerateColumns="false">
          <Columns>
            <asp:BoundField DataField="Lib_labTaskName" HeaderText="Labour/Lib.Task" />
            <asp:BoundField DataField="QC_Name" HeaderText="Quality Check" />
            <asp:BoundField DataField="SpotItem" HeaderText="Spot" />
            <asp:BoundField DataField="TaskNm" HeaderText="Task" />
            <asp:BoundField DataField="User_Name" HeaderText="UserName" />
            <asp:BoundField DataField="QC_Date" HeaderText="QCT Date" DataFormatString="{0:dd/MM/yyyy}" />
            <asp:BoundField DataField="Check_Remark" HeaderText="Remark" />
            <asp:BoundField DataField="CheckStatus" HeaderText="Status" />
            <asp:BoundField DataField="Check_User_Name" HeaderText="UserName" />
            <asp:BoundField DataField="Check_Status_Date" HeaderText="Date" DataFormatString="{0:dd/MM/yyyy}" />
            <asp:BoundField DataField="Approve_Remark" HeaderText="Remark" />
            <asp:BoundField DataField="ApproveStatus" HeaderText="Status" />
            <asp:BoundField DataField="Approve_User_Name" HeaderText="UserName" />
            <asp:BoundField DataField="Approve_Status_Date" HeaderText="Date" DataFormatString="{0:dd/MM/yyyy}" />
            <asp:TemplateField HeaderText="Doc">
              <ItemTemplate><a href="#" onclick="return openAttachment(this.getAttribute('data-qcid'), 'QCCompletion', document.getElementById('<%= hdDocTypeID.ClientID %>').value);" data-qcid='<%# Eval("QC_Id") %>'><%# Eval("Doc_Count") %></a></ItemTemplate>
            </asp:TemplateField>
          </Columns>
        </asp:GridView>
      </div>
      <uc:Pager ID="GridViewPager" runat="server" />
    </ContentTemplate>
  </asp:UpdatePanel>
  <uc:FileAttachment ID="FileAttachment1" runat="server" />
  <asp:HiddenField ID="hdProjectId" runat="server" Value="0" />
  <asp:HiddenField ID="hdQcTriggerType" runat="server" Value="0" />
  <asp:HiddenField ID="hdTaCategory" runat="server" Value="0" />
  <asp:HiddenField ID="hdLibLabourTask" runat="server" Value="0" />
  <asp:HiddenField ID="hdQcList" runat="server" Value="0" />
  <asp:HiddenField ID="hdSpotList" runat="server" Value="0" />
  <asp:HiddenField ID="hdTaskStatus" runat="server" />
  <asp:HiddenField ID="hdGUID" runat="server" />
  <asp:HiddenField ID="hdDocTypeID" runat="server" />
  <script type="text/javascript">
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
    function statusChanged() {
      var arrStatus = [], list = el('TaskStatus');
      for (var i = 0; i < list.options.length; i++) if (list.options[i].selected) arrStatus.push(list.options[i].value);
      el('hdTaskStatus').value = arrStatus.join(',');
    }
    // The lists follow the project and the trigger type (1 task, 2 labour).
    function projectChanged() {
      var intProject = +el('hdProjectId').value;
      PageMethods.GetQCBrowse_QcList(intProject, function (json) { fill('ddlQcList', json, 'QCList_Id', 'QCL_Name', 'hdQcList'); });
      PageMethods.GetQCBrowse_SpotList(intProject, function (json) { fill('ddlSpotList', json, 'SpotList_Id', 'Spot_Name', 'hdSpotList'); });
      PageMethods.GetQcBrowse_TaskCategory(intProject, +el('hdQcTriggerType').value, 0, function (json) { fill('ddlManualTaskCategory', json, 'Category_Id', 'Category_Name', 'hdTaCategory'); categoryChanged(); });
    }
    function categoryChanged() {
      PageMethods.GetQcBrowse_TaskLibByCategory(+el('hdTaCategory').value, +el('hdQcTriggerType').value, +el('hdProjectId').value, function (json) {
        fill('ddlLabourLibTask', json, 'Lib_Labour_Task_Id', 'Lib_labTaskName', 'hdLibLabourTask');
      });
    }
    function printReport() {
      PageMethods.PrintBill(el('hdProjectId').value, el('hdTaskStatus').value, el('hdQcTriggerType').value, el('hdLibLabourTask').value, el('hdQcList').value,
                            el('hdSpotList').value, el('txtFromDate').value, el('txtToDate').value, function (strUrl) { if (strUrl) window.open(strUrl, '_blank'); });
    }
    PageMethods.getProjectListByName(function (json) {
      fill('ddlProject', json, 'ProjNo', 'ProjNM', 'hdProjectId');
      if (el('hdProjectId').value != '0') projectChanged();
    });
  </script>
</asp:Content>
