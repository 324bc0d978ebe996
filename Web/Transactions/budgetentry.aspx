<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="Transactions_BudgetEntry" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <h2>Budget entry</h2>
  <div id="lblMsg" runat="server"></div>
  <div id="lblErrorMsg" runat="server" visible="false"></div>
  <div id="lblMessage" runat="server"></div>
  <asp:DropDownList ID="ddlProject" runat="server" onchange="loadTree()" />
  <asp:RadioButtonList ID="rdoidentification" runat="server" RepeatDirection="Horizontal" onclick="loadTree()">
    <asp:ListItem Value="0" Text="WBS" Selected="True" />
    <asp:ListItem Value="1" Text="Identification" />
  </asp:RadioButtonList>
  <table id="tblBudget"></table>
  <div id="divTask" style="display:none">
    <h3 id="hTask"></h3>
    <div id="divBalance"></div>
    <select id="selType" onchange="loadTask()"><option value="1">Budget</option><option value="2">Release</option></select>
    <select id="selRefType"></select>
    Amount <input type="text" id="txtAmount" /> Remark <input type="text" id="txtRemark" />
    Valid till <input type="text" id="txtValidTill" placeholder="dd/mm/yyyy" />
    <input type="button" value="Save" onclick="saveBudget()" />
    <table id="tblTrans"></table>
  </div>
  <div id="divwaitInProgress1" runat="server"></div>
  <script type="text/javascript">
    var taskNo = 0;
    function el(id) { return document.getElementById(id); }
    function project() { return el('<%= ddlProject.ClientID %>').value; }
    function message(text) { el('<%= lblMessage.ClientID %>').textContent = text; }
    function identification() { return document.querySelector('#<%= rdoidentification.ClientID %> input:checked').value; }
    function row(r) {
      var tr = document.createElement('tr'), pad = new Array(parseInt(r.LevelId)).join('&nbsp;&nbsp;&nbsp;');
      tr.innerHTML = '<td>' + pad + (r.Task_type == '31' ? '<a href="#" onclick="return expand(this, ' + r.Task_No + ')">+</a> ' : '') +
        '<a href="#" onclick="return selectTask(' + r.Task_No + ', this.textContent)">' + r.Task_Name + '</a></td><td>' + r.Est_Amount + '</td><td>' + r.Budget_Amt +
        '</td><td>' + r.Budget_Allocated + '</td><td>' + r.Budget_UnAllocated + '</td>';
      return tr;
    }
    function loadTree() {
      el('tblBudget').innerHTML = ''; el('divTask').style.display = 'none';
      if (project() == '0') return;
      PageMethods.GetAllData(parseInt(project()), 0, parseInt(identification()), function (json) {
        var rows = JSON.parse(json);
        el('tblBudget').innerHTML = '<tr><th>Task</th><th>Estimate</th><th>Budget</th><th>Released</th><th>Balance</th></tr>';
        for (var i = 1; i < rows.length; i++) el('tblBudget').appendChild(row(rows[i]));
      });
    }
    function expand(link, parent) {
      var tr = link.parentNode.parentNode;
      link.removeAttribute('onclick'); link.textContent = '-';
      PageMethods.GetAllData(parseInt(project()), parent, parseInt(identification()), function (json) {
        JSON.parse(json).forEach(function (r) { tr.parentNode.insertBefore(row(r), tr.nextSibling); });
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
      PageMethods.GetWBSTransaction(taskNo, parseInt(type), function (list) {
        var html = '<tr><th>Amount</th><th>Remark</th><th>Status</th><th>Entered</th><th>By</th><th>Approved by</th><th>Valid till</th><th></th></tr>';
        list.forEach(function (t) {
          html += '<tr><td>' + t.Trans_Amt + '</td><td>' + t.Remark + '</td><td>' + t.Status_Name + '</td><td>' + t.Entry_Date + '</td><td>' + t.Enter_By + '</td><td>' + t.Approved_By +
            '</td><td>' + t.ValidTill_Date + '</td><td>' + (t.Status == '1' ? '<input type="button" value="Approve" onclick="approve(' + t.WBTrans_Id + ')" /> ' : '') +
            '<input type="button" value="Delete" onclick="remove(' + t.WBTrans_Id + ')" /></td></tr>';
        });
        el('tblTrans').innerHTML = html;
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
    function approve(id) {
      PageMethods.ApproveWbsTransactionValidate(project(), function (right) {
        if (right == 'true') PageMethods.ApproveWbsTransaction(String(id), project(), answer);
        else message("You Don't have rights to Approve Budget,Please Contact Adminiistrator !!");
      });
    }
    function remove(id) { PageMethods.DeleteWbsTransaction(String(id), project(), answer); }
  </script>
</asp:Content>
