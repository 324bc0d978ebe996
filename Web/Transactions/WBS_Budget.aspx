<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="Transactions_WBS_Budget_" %>
<%@ Register Src="~/UserControls/WBSTreePopUp.ascx" TagPrefix="uc" TagName="WBSTree" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <h2>Budget by WBS</h2>
  <div id="lblSuccessMessage" runat="server" visible="false"></div>
  <div id="lblErrMessage" runat="server" visible="false"></div>
  <asp:DropDownList ID="ddlProject" runat="server" AutoPostBack="true" />
  <asp:TextBox ID="txtFromDate" runat="server" />
  <asp:TextBox ID="txtToDate" runat="server" />
  <asp:UpdatePanel ID="UpPnlTemplate" runat="server">
    <ContentTemplate>
      <asp:DropDownList ID="drpTemplate" runat="server" AutoPostBack="true" />
      <asp:LinkButton ID="lnkUpdateTemplate" runat="server" Text="Columns" Enabled="false" />
      <asp:LinkButton ID="lnkfakebtn" runat="server" />
      <asp:Panel ID="pnlTemplates" runat="server">
        <asp:Label ID="lblHeader" runat="server" />
        <asp:LinkButton ID="lnkClose" runat="server" Text="Close" />
        <asp:Label ID="lblNameTemp" runat="server" Text="Template" />
        <asp:TextBox ID="txtTemplate" runat="server" />
        <asp:CheckBox ID="chkHeader" runat="server" />
        <asp:DataList ID="dlTemplates" runat="server">
          <ItemTemplate>
            <asp:CheckBox ID="chkSelected" runat="server" Checked='<%# Convert.ToBoolean(Eval("Selected")) %>' />
            <asp:Label ID="lblitem" runat="server" Text='<%# Eval("Field_Caption") %>' />
          </ItemTemplate>
        </asp:DataList>
        <asp:Label ID="lblMsg" runat="server" Visible="false" />
        <asp:LinkButton ID="lnkNewTemplate" runat="server" Text="New" />
        <asp:LinkButton ID="lnkSaveTemplate" runat="server" Text="Save" />
      </asp:Panel>
      <ajaxToolkit:ModalPopupExtender ID="mdlTemplates" runat="server" TargetControlID="lnkfakebtn" PopupControlID="pnlTemplates" CancelControlID="lnkClose" />
    </ContentTemplate>
  </asp:UpdatePanel>
  <div id="divDetails" runat="server" visible="false">
    <div id="Sectionformfull" runat="server">
      <ajaxToolkit:Accordion ID="MyAccordion" runat="server">
        <Panes>
          <ajaxToolkit:AccordionPane ID="AccordionPane1" runat="server">
            <Header>Budget for <asp:Label ID="lblName" runat="server" Text="All" /></Header>
            <Content>
              <asp:RadioButtonList ID="rdbtnSelect" runat="server" AutoPostBack="true" RepeatDirection="Horizontal">
                <asp:ListItem Value="0" Text="Task" Selected="True" />
                <asp:ListItem Value="1" Text="Material" />
                <asp:ListItem Value="2" Text="Labour" />
                <asp:ListItem Value="3" Text="Equipment" />
              </asp:RadioButtonList>
              <asp:UpdatePanel ID="UpdatePanel1" runat="server">
                <ContentTemplate>
                  <uc:WBSTree ID="WBSTaskTree" runat="server" />
                  <uc:WBSTree ID="WBSMaterialTree" runat="server" />
                  <uc:WBSTree ID="WBSLabourTree" runat="server" />
                  <uc:WBSTree ID="WBSEquipmentTree" runat="server" />
                </ContentTemplate>
              </asp:UpdatePanel>
              <ul>
                <li id="liLevel" runat="server">
                  <asp:DropDownList ID="ddlLevel" runat="server">
                    <asp:ListItem Value="1" Text="Level 1" />
                    <asp:ListItem Value="2" Text="Level 2" />
                    <asp:ListItem Value="3" Text="Level 3" />
                    <asp:ListItem Value="4" Text="Level 4" />
                    <asp:ListItem Value="5" Text="Level 5" />
                  </asp:DropDownList>
                </li>
                <li id="li1" runat="server">
                  <asp:Button ID="imgbtnRefresh" runat="server" Text="Refresh" OnClientClick="loadReport(); return false;" />
                  <asp:Button ID="imgbtnReset" runat="server" Text="Reset" />
                </li>
              </ul>
              <table id="tblReport"></table>
            </Content>
          </ajaxToolkit:AccordionPane>
          <ajaxToolkit:AccordionPane ID="AccordionPane2" runat="server" Visible="false">
            <Header>Budget<asp:Label ID="lblSearchResult" runat="server" /></Header>
            <Content>
              <asp:Button ID="imgbtnPrint" runat="server" Text="Print" />
              <asp:DropDownList ID="DropDownList1" runat="server" />
              <div id="divGrid" runat="server" visible="false">
                <div id="divGrid1" runat="server">
                  <asp:GridView ID="gvEstimateVersionBrowse" runat="server" AutoGenerateColumns="false" />
                </div>
              </div>
            </Content>
          </ajaxToolkit:AccordionPane>
        </Panes>
      </ajaxToolkit:Accordion>
    </div>
  </div>
  <div id="divwaitInProgress1" runat="server"></div>
  <asp:HiddenField ID="hdTaskNo" runat="server" Value="0" />
  <asp:HiddenField ID="hdSelectedNode" runat="server" />
  <asp:HiddenField ID="hdTreeId" runat="server" />
  <asp:HiddenField ID="hdTaskName" runat="server" />
  <asp:HiddenField ID="hdChildCount" runat="server" />
  <asp:HiddenField ID="hdNodeType" runat="server" />
  <asp:HiddenField ID="hdPageType" runat="server" />
  <asp:HiddenField ID="hdNodePath" runat="server" />
  <asp:HiddenField ID="hdnSearchNodeTreeID" runat="server" Value="-1" />
  <asp:HiddenField ID="hdMSPXMLServerPath" runat="server" />
  <asp:HiddenField ID="hdMaterialList" runat="server" Value="50" />
  <asp:HiddenField ID="hdMatCatID" runat="server" />
  <asp:HiddenField ID="hdMaterialCatId" runat="server" />
  <asp:HiddenField ID="hdLabourList" runat="server" Value="40" />
  <asp:HiddenField ID="hdEquipList" runat="server" Value="60" />
  <asp:HiddenField ID="hdLibNo" runat="server" Value="0" />
  <asp:HiddenField ID="hdnSearchList" runat="server" />
  <asp:HiddenField ID="hdPOSearchType" runat="server" />
  <asp:HiddenField ID="hdTaskList" runat="server" Value="4" />
  <asp:HiddenField ID="HdIsPinned" runat="server" />
  <asp:HiddenField ID="HdSelectDropdownPinned" runat="server" />
  <asp:HiddenField ID="hdHelp" runat="server" />
  <script type="text/javascript">
    var columns = [];
    function el(id) { return document.getElementById(id); }
    function getData(parent, done) {
      var template = parseInt(el('<%= drpTemplate.ClientID %>').value) || 0, select = document.querySelector('#<%= rdbtnSelect.ClientID %> input:checked');
      PageMethods.GetAllData(parseInt(el('<%= ddlProject.ClientID %>').value), parent, 0, parseInt(el('<%= ddlLevel.ClientID %>').value), el('<%= txtFromDate.ClientID %>').value,
        el('<%= txtToDate.ClientID %>').value, '<%= Session("username") %>', '<%= Session("CompName") %>', select ? parseInt(select.value) : 0, template, function (json) { done(JSON.parse(json)); });
    }
    function row(r) {
      var tr = document.createElement('tr'), pad = new Array(parseInt(r.LevelId)).join('&nbsp;&nbsp;&nbsp;'), html = '<td>' + pad +
        (r.Task_type == '31' ? '<a href="#" onclick="return expand(this, ' + r.Task_No + ')">+</a> ' : '') + r.Task_Name + '</td>';
      columns.forEach(function (c) { html += '<td>' + r[c] + '</td>'; });
      tr.innerHTML = html;
      return tr;
    }
    function loadReport() {
      getData(0, function (rows) {
        var html = '<tr><th>Task</th>';
        columns = Object.keys(rows[0]).filter(function (c) { return ['Task_No', 'Task_Name', 'Tree_id', 'Task_type', 'ParentId', 'LevelId'].indexOf(c) < 0; });
        columns.forEach(function (c) { html += '<th>' + c + '</th>'; });
        el('tblReport').innerHTML = html + '</tr>';
        rows.slice(1).forEach(function (r) { el('tblReport').appendChild(row(r)); });
      });
    }
    function expand(link, parent) {
      var tr = link.parentNode.parentNode;
      link.removeAttribute('onclick'); link.textContent = '-';
      getData(parent, function (rows) { rows.forEach(function (r) { tr.parentNode.insertBefore(row(r), tr.nextSibling); }); });
      return false;
    }
  </script>
</asp:Content>
