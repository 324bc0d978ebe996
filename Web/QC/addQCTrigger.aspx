<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="QC_addQCTrigger" EnableEventValidation="false" %>
<%@ Register Src="~/UserControls/WbsTreePopUpQC.ascx" TagPrefix="uc" TagName="WbsTreePopUpQC" %>
<%@ Register Src="~/UserControls/Pager.ascx" TagPrefix="uc" TagName="Pager" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <h2>Add QC trigger</h2>
  <div id="lblSuccessMsg" runat="server" style="display:none"></div>
  <asp:UpdatePanel ID="upMessage" runat="server"><ContentTemplate><div id="lblErrorMsg" runat="server"></div></ContentTemplate></asp:UpdatePanel>
  <asp:DropDownList ID="ddlProject" runat="server" onchange="projectChanged(true)" />
  <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="ddlProject" InitialValue="0" ErrorMessage="Select project" ValidationGroup="Add" />
  <select id="selMode" onchange="typeChanged()"><option value="">New triggers</option><option value="Manual">Quality checks from triggers</option></select>
  <asp:DropDownList ID="ddlQcTriggerType" runat="server" onchange="typeChanged()">
    <asp:ListItem Value="0" Text="Select" />
    <asp:ListItem Value="1" Text="Task" />
    <asp:ListItem Value="2" Text="Labour" />
  </asp:DropDownList>
  <asp:RequiredFieldValidator ID="RequiredFieldValidator2" runat="server" ControlToValidate="ddlQcTriggerType" InitialValue="0" ErrorMessage="Select trigger type" ValidationGroup="Add" />
  <asp:DropDownList ID="ddlAlltask" runat="server" onchange="pick(this, 'hdTask')" />
  <asp:DropDownList ID="ddlManualTaskCategory" runat="server" onchange="manualCategoryChanged()" />
  <asp:DropDownList ID="ddlManualLabourTask" runat="server" onchange="pick(this, 'hd_Labour')" />
  <asp:DropDownList ID="ddlQcList" runat="server" onchange="pick(this, 'hdQcList', 'hd_QcListName')" />
  <asp:RequiredFieldValidator ID="RequiredFieldValidator4" runat="server" ControlToValidate="ddlQcList" InitialValue="Select" ErrorMessage="Select QC list" ValidationGroup="Save" />
  <asp:DropDownList ID="ddlSpotList" runat="server" onchange="pick(this, 'hdSpotList', 'hd_SpotListName')" />
  <asp:RequiredFieldValidator ID="RequiredFieldValidator6" runat="server" ControlToValidate="ddlSpotList" InitialValue="Select" ErrorMessage="Select spot list" ValidationGroup="Save" />
  <asp:TextBox ID="txtQCDate" runat="server" />
  <asp:RegularExpressionValidator ID="RegularExpressionValidator4" runat="server" ControlToValidate="txtQCDate" ValidationExpression="\d{1,2}/\d{1,2}/\d{4}.*" ErrorMessage="Invalid date" ValidationGroup="Save" />
  <asp:DropDownList ID="ddlcheckedby" runat="server" onchange="pick(this, 'hdCheckedBy', 'hd_CheckedByName')" />
  <asp:RequiredFieldValidator ID="RequiredFieldValidator7" runat="server" ControlToValidate="ddlcheckedby" ErrorMessage="Select checked by" ValidationGroup="Save" />
  <asp:DropDownList ID="ddlApprovedby" runat="server" onchange="pick(this, 'hdApprovedBy', 'hd_ApprovedByName')" />
  <asp:RequiredFieldValidator ID="RequiredFieldValidator8" runat="server" ControlToValidate="ddlApprovedby" ErrorMessage="Select approved by" ValidationGroup="Save" />
  <asp:UpdatePanel ID="upWBS" runat="server">
    <ContentTemplate>
      <asp:Label ID="lblWBSFilterInfo" runat="server" />
      <asp:ImageButton ID="imgbtnWBSFilter" runat="server" AlternateText="WBS filter" />
      <uc:WbsTreePopUpQC ID="WbsTreePopUpQC1" runat="server" />
      <asp:TextBox ID="txttreeid" runat="server" />
      <asp:HiddenField ID="hdTreeId" runat="server" />
      <asp:HiddenField ID="hd_TreeName" runat="server" />
    </ContentTemplate>
  </asp:UpdatePanel>
  <asp:DropDownList ID="ddlTaskCategory" runat="server" onchange="taskCategoryChanged()" />
  <asp:DropDownList ID="ddlTask" runat="server" onchange="pick(this, 'hdTask')" />
  <asp:DropDownList ID="ddlLabourCategory" runat="server" onchange="labourCategoryChanged()" />
  <asp:RequiredFieldValidator ID="RequiredFieldValidator11" runat="server" ControlToValidate="LabourList" ErrorMessage="Select labour" ValidationGroup="Labour" />
  <select id="LabourList" runat="server" multiple="true" onchange="labourChanged()"></select>
  <asp:TextBox ID="txtDueDays" runat="server" />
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
    function el(strId) { return document.getElementById('ctl00_contentMain_' + strId); }
    // Fills a list from a page method's JSON rows (value, text columns) and chooses the value its hidden field keeps.
    function fill(strList, json, strValue, strText, strHidden, fnKeep) {
      var list = el(strList), rows = JSON.parse(json);
      list.options.length = 0;
      if (!list.multiple) list.options.add(new Option('--Select--', '0'));
      for (var i = 0; i < rows.length; i++) if (!fnKeep || fnKeep(rows[i])) list.options.add(new Option(rows[i][strText], rows[i][strValue]));
      var arrKept = el(strHidden).value.split(',');
      for (var j = 0; j < list.options.length; j++) list.options[j].selected = arrKept.indexOf(list.options[j].value) >= 0;
      if (!list.multiple && list.selectedIndex < 0) list.selectedIndex = 0;
    }
    function pick(list, strHidden, strNameHidden) {
      el(strHidden).value = list.value == 'Select' ? '0' : list.value;
      if (strNameHidden) el(strNameHidden).value = list.selectedIndex > 0 ? list.options[list.selectedIndex].text : '';
    }
    var arrProjects = [];
    function projectChanged(blnPicked) {
      var list = el('ddlProject'), strProject = list.value;
      if (blnPicked) el('hdProjectId').value = strProject;
      for (var i = 0; i < arrProjects.length; i++) if (String(arrProjects[i].ProjNo) == strProject) el('hdLibNo').value = arrProjects[i].Lib_No;
      PageMethods.GetAllTaskCategory(+el('hdLibNo').value, function (json) { fill('ddlTaskCategory', json, 'Category_Code', 'Category_Name', 'hdTaCategory'); taskCategoryChanged(true); });
      PageMethods.GetAllLabourCategory(+strProject, function (json) { fill('ddlLabourCategory', json, 'Cat_Id', 'Cat_Name', 'hdLabourCategory'); labourCategoryChanged(true); });
      PageMethods.GetAllTask(function (json) { fill('ddlAlltask', json, 'Task_No', 'TaskNm', 'hdTask', function (row) { return String(row.Projno) == strProject; }); });
      manualCategoryChanged(true);
    }
    function taskCategoryChanged(blnKeep) {
      if (!blnKeep) pick(el('ddlTaskCategory'), 'hdTaCategory');
      PageMethods.GetAllTaskByCategory(+el('hdTaCategory').value, +el('hdLibNo').value, function (json) { fill('ddlTask', json, 'Lib_Task_No', 'Task_Name', 'hdTask'); });
    }
    function labourCategoryChanged(blnKeep) {
      if (!blnKeep) pick(el('ddlLabourCategory'), 'hdLabourCategory');
      PageMethods.GetAllLabourByLabourCategory(+el('hdLabourCategory').value, +el('hdProjectId').value, function (json) { fill('LabourList', json, 'Labour_No', 'Labour_Name', 'hd_Labour'); });
    }
    function labourChanged() {
      var arrLabour = [], list = el('LabourList');
      for (var i = 0; i < list.options.length; i++) if (list.options[i].selected) arrLabour.push(list.options[i].value);
      el('hd_Labour').value = arrLabour.join(',');
    }
    // Quality checks from triggers: the triggers' task or labour (by category) of the chosen type.
    function manualCategoryChanged(blnReload) {
      var blnLabour = el('hdQcTriggerType').value == '2', strCategory = el('ddlManualTaskCategory').value || '0';
      var fnItems = function (json) { fill('ddlManualLabourTask', json, blnLabour ? 'Labour_No' : 'Lib_Task_No', blnLabour ? 'Labour_Name' : 'Task_Name', 'hd_Labour'); };
      if (blnReload) {
        var fnCategories = function (json) { fill('ddlManualTaskCategory', json, blnLabour ? 'Cat_Id' : 'Category_Code', blnLabour ? 'Cat_Name' : 'Category_Name', 'hdTaCategory'); };
        if (blnLabour) PageMethods.GetAllLabourCategory(+el('hdProjectId').value, fnCategories); else PageMethods.GetAllTaskCategory(+el('hdLibNo').value, fnCategories);
      }
      if (blnLabour) PageMethods.GetAllLabourByLabourCategory(+strCategory, +el('hdProjectId').value, fnItems); else PageMethods.GetAllTaskByCategory(+strCategory, +el('hdLibNo').value, fnItems);
    }
    function typeChanged() {
      var strType = el('ddlQcTriggerType').value, blnManual = document.getElementById('selMode').value == 'Manual';
      el('hdQcTriggerType').value = strType;
      el('hdQcType').value = blnManual ? 'Manual' : strType == '1' ? 'Task' : strType == '2' ? 'Labour' : '';
      // A quality check takes its lists, checker, approver and days from the trigger.
      var arrValidators = ['RequiredFieldValidator4', 'RequiredFieldValidator6', 'RequiredFieldValidator7', 'RequiredFieldValidator8', 'RequiredFieldValidator9',
                           'RequiredFieldValidator10', 'CompareValidator1', 'CompareValidator2'];
      for (var i = 0; i < arrValidators.length; i++) el(arrValidators[i]).enabled = el(arrValidators[i])._enabled = !blnManual;
      if (el('hdProjectId').value != '0') manualCategoryChanged(true);
    }
    document.getElementById('selMode').value = el('hdQcType').value == 'Manual' ? 'Manual' : '';
    window.addEventListener('load', function () { if (el('hdQcType').value == 'Manual') typeChanged(); });
    PageMethods.getProjectListByName(function (json) {
      arrProjects = JSON.parse(json);
      fill('ddlProject', json, 'ProjNo', 'ProjNM', 'hdProjectId');
      if (el('hdProjectId').value != '0') projectChanged(false);
    });
    PageMethods.GetAllUsers(function (json) {
      fill('ddlcheckedby', json, 'UCat_Id', 'UCat_Name', 'hdCheckedBy');
      fill('ddlApprovedby', json, 'UCat_Id', 'UCat_Name', 'hdApprovedBy');
    });
  </script>
</asp:Content>
