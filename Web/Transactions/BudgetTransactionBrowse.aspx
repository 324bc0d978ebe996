<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="Transactions_BudgetTransactionBrowse" %>
<%@ Register Src="~/UserControls/WbsTreePopUpQC.ascx" TagPrefix="uc" TagName="WbsTree" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <h2>Budget transactions</h2>
  <div id="lblSuccessMsg" runat="server"></div>
  <select id="selProject" onchange="document.getElementById('<%= hdProjectId.ClientID %>').value = this.value;"></select>
  <asp:UpdatePanel ID="upWBS" runat="server">
    <ContentTemplate>
      <div id="lblErrorMsg" runat="server"></div>
      <asp:ImageButton ID="imgbtnWBSFilter" runat="server" AlternateText="WBS" />
      <asp:Label ID="lblWBSFilterInfo" runat="server" />
      <uc:WbsTree ID="WbsTreePopUpQC" runat="server" />
      <asp:HiddenField ID="hdProjectId" runat="server" />
      <asp:HiddenField ID="hdnWBSFilterInfo" runat="server" />
      <asp:HiddenField ID="hdTreeId" runat="server" />
      <asp:HiddenField ID="hd_TreeName" runat="server" />
      <asp:HiddenField ID="hdLibNo" runat="server" />
      <asp:HiddenField ID="hdtaskno" runat="server" />
    </ContentTemplate>
  </asp:UpdatePanel>
  <select id="selTransType"><option value="0">All transactions</option><option value="1">Budget</option><option value="2">Release</option></select>
  <select id="selConsumption"><option value="0">All references</option></select>
  <select id="selStatus"><option value="0">Any status</option><option value="1">Pending</option><option value="2">Approved</option></select>
  From <input type="date" id="txtFrom" /> To <input type="date" id="txtTo" />
  <input type="button" value="Search" onclick="loadTransactions(0)" />
  <input type="button" value="Approve selected" onclick="approveSelected()" />
  <div id="divMessage"></div>
  <table id="tblTrans"></table>
  <input type="button" value="Previous" onclick="loadTransactions(page - 1)" /> <span id="spnPage"></span> <input type="button" value="Next" onclick="loadTransactions(page + 1)" />
  <script type="text/javascript">
    var page = 0, size = 10, total = 0;
    function el(id) { return document.getElementById(id); }
    function project() { return el('<%= hdProjectId.ClientID %>').value; }
    el('txtFrom').value = el('txtTo').value = new Date().toISOString().substring(0, 10);
    PageMethods.getProjectListByName(function (json) {
      el('selProject').add(new Option('--Select project--', '0'));
      JSON.parse(json).forEach(function (p) { el('selProject').add(new Option(p.ProjNM, p.ProjNo)); });
      el('selProject').value = project() || '0';
    });
    PageMethods.GetReftypeMaster(2, function (json) {
      JSON.parse(json).forEach(function (t) { el('selConsumption').add(new Option(t.Ref_Type_Name, t.Ref_Type_Id)); });
    });
    function loadTransactions(index) {
      if (index < 0 || (index > 0 && index * size >= total)) return;
      var filter = { ProjectNo: parseInt(project()) || 0, TreeNo: el('<%= hdTreeId.ClientID %>').value, TransactionType: el('selTransType').value, ConsumptionType: el('selConsumption').value,
        Status: el('selStatus').value, FromDate: el('txtFrom').value, ToDate: el('txtTo').value, PageIndex: index, PageSize: String(size) };
      PageMethods.GetTranscationBrowseData(filter, function (json) {
        var r = JSON.parse(json), html = '<tr><th></th><th>Task</th><th>Type</th><th>Reference</th><th>Amount</th><th>Status</th><th>Entered</th><th>By</th><th>Approved by</th><th>Valid till</th><th>Remark</th></tr>';
        if (r.Result != 'Success') { el('divMessage').textContent = r.ErrorDesc; return; }
        page = index; total = r.DataCount[0].TotalRecords;
        r.DataList.forEach(function (t) {
          html += '<tr><td>' + (t.Status == 1 ? '<input type="checkbox" value="' + t.transid + '" />' : '') + '</td><td>' + t.Task_Name + '</td><td>' + t.Trans_Type_Name + '</td><td>' + t.Ref_Type_Name +
            '</td><td>' + t.Trans_Amt + '</td><td>' + t.Status_Name + '</td><td>' + t.Entry_Date + '</td><td>' + t.User_Name + '</td><td>' + t.Approved_By + '</td><td>' + t.ValidTill_Date + '</td><td>' + t.Remark + '</td></tr>';
        });
        el('tblTrans').innerHTML = html;
        el('spnPage').textContent = 'Page ' + (page + 1) + ' of ' + Math.max(1, Math.ceil(total / size)) + ' (' + total + ' transactions)';
      });
    }
    function approveSelected() {
      var list = [];
      document.querySelectorAll('#tblTrans input:checked').forEach(function (c) { list.push({ transid: c.value }); });
      PageMethods.ApproveWbsTransactionValidate(project(), function (right) {
        if (right != 'true') { el('divMessage').textContent = "You Don't have rights to Approve Budget,Please Contact Adminiistrator !!"; return; }
        PageMethods.ApproveWbsTransaction({ lstBudgetTransaction: list }, function (json) {
          var r = JSON.parse(json);
          el('divMessage').textContent = r.Result == 'Success' ? r.Data.length + ' transaction(s) approved' : r.ErrorDesc;
          loadTransactions(page);
        });
      });
    }
  </script>
</asp:Content>
