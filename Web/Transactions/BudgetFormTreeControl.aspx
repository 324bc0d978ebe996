<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="Transactions_BudgetFormTreeControl" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <h2>Budget</h2>
  <asp:DropDownList ID="ddlProject" runat="server" onchange="loadTree()" />
  <div id="divMessage"></div>
  <table id="tblBudget"></table>
  <div id="divTask" style="display:none">
    <h3 id="hTask"></h3>
    <div id="divBalance"></div>
    <select id="selType" onchange="loadTask()"><option value="1">Budget</option><option value="2">Release</option></select>
    <select id="selRefType"></select>
    Amount <input type="text" id="txtAmount" /> Remark <input type="text" id="txtRemark" />
    Valid till <input type="text" id="txtValidTill" placeholder="dd/mm/yyyy" />
    <input type="button" value="Save" onclick="saveBudget()" />
    <table id="tblHistory"></table>
  </div>
  <script type="text/javascript">
    var taskNo = 0;
    function el(id) { return document.getElementById(id); }
    function project() { return el('<%= ddlProject.ClientID %>').value; }
    function message(text) { el('divMessage').textContent = text; }
    function row(r, level) {
      var tr = document.createElement('tr'), pad = new Array(level).join('&nbsp;&nbsp;&nbsp;');
      tr.innerHTML = '<td>' + pad + (r.Task_type == 31 ? '<a href="#" onclick="return expand(this, ' + r.Task_No + ', ' + (level + 1) + ')">+</a> ' : '') +
        '<a href="#" onclick="return selectTask(' + r.Task_No + ', this.textContent)">' + r.Task_Name + '</a></td><td>' + r.Est_Amount + '</td><td>' + r.Budget_Amt +
        '</td><td>' + r.Budget_Approved + '</td><td>' + r.Budget_Allocated + '</td><td>' + r.Budget_Balance + '</td>';
      return tr;
    }
    function loadTree() {
      el('tblBudget').innerHTML = ''; el('divTask').style.display = 'none';
      if (project() == '0') return;
      PageMethods.GetAllData(parseInt(project()), 0, function (json) {
        el('tblBudget').innerHTML = '<tr><th>Task</th><th>Estimate</th><th>Budget</th><th>Approved</th><th>Released</th><th>Balance</th></tr>';
        JSON.parse(json).forEach(function (r) { el('tblBudget').appendChild(row(r, 1)); });
      });
    }
    function expand(link, parent, level) {
      var tr = link.parentNode.parentNode;
      link.removeAttribute('onclick'); link.textContent = '-';
      PageMethods.GetAllData(parseInt(project()), parent, function (json) {
        JSON.parse(json).reverse().forEach(function (r) { tr.parentNode.insertBefore(row(r, level), tr.nextSibling); });
      });
      return false;
    }
    function selectTask(task, name) {
      taskNo = task; el('hTask').textContent = name; el('divTask').style.display = '';
      loadTask();
      return false;
    }
    function loadTask() {
      var type = el('selType').value;
      fetch('BudgetTransactionBrowse.aspx/GetReftypeMaster', { method: 'POST', headers: { 'Content-Type': 'application/json; charset=utf-8' }, body: JSON.stringify({ Type: parseInt(type) }) })
        .then(function (r) { return r.json(); }).then(function (r) {
          el('selRefType').innerHTML = '';
          JSON.parse(r.d).forEach(function (t) { el('selRefType').add(new Option(t.Ref_Type_Name, t.Ref_Type_Id)); });
        });
      PageMethods.GetWBSBudgetDetails(taskNo, function (rows) {
        PageMethods.GetCloseWBSBudgetDetails(taskNo, function (close) {
          var b = rows[0], c = close[0];
          el('divBalance').textContent = 'Approved budget ' + b.Approved_Budget + ', released ' + b.Release_Approved_Budget + ', balance to release ' + b.Balance_to_Release_Budget +
            ', consumed ' + b.Consumed_Budget + '; last release ' + c.Last_ReleaseBudget + ', consumed of it ' + c.Consume_LastReleaseBudget + ', balance ' + c.Balance_Budget;
        });
      });
      PageMethods.LoadAllocateHistory(taskNo, parseInt(type), function (json) {
        var html = '<tr><th>Task</th><th>Amount</th><th>Status</th><th>Entered</th><th>By</th><th>Approved by</th><th>Remark</th><th></th></tr>';
        JSON.parse(json).forEach(function (t) {
          html += '<tr><td>' + t.Task_Name + '</td><td>' + t.Trans_Amt + '</td><td>' + t.Status_Name + '</td><td>' + t.Entry_Date + '</td><td>' + t.User_Name + '</td><td>' + t.Approved_By +
            '</td><td>' + t.Remark + '</td><td>' + (t.Status_Name == 'Pending' ? '<input type="button" value="Approve" onclick="approve(' + t.WBTrans_Id + ')" /> ' : '') +
            '<input type="button" value="Delete" onclick="remove(' + t.WBTrans_Id + ')" /></td></tr>';
        });
        el('tblHistory').innerHTML = html;
      });
    }
    function refresh(text) { message(text); loadTask(); }
    function saveBudget() {
      var type = el('selType').value;
      PageMethods.SaveBudgetData(taskNo, parseFloat(el('txtAmount').value) || 0, project(), el('txtRemark').value || 'N/A', type,
        type == '1' ? 'N/A' : el('txtValidTill').value, parseInt(el('selRefType').value) || 0, function (result) {
          refresh(result.indexOf('Success-') == 0 ? 'Saved (transaction ' + result.split('-')[1] + ')' : result);
        });
    }
    function answer(json) { var r = JSON.parse(json); refresh(r.Result == 'Success' ? 'Done' : r.ErrorDesc); }
    function approve(id) { PageMethods.ApproveWbsTransaction(String(id), project(), answer); }
    function remove(id) { PageMethods.DeleteWbsTransaction(String(id), project(), answer); }
  </script>
</asp:Content>
