<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/HRMaster.Master" Inherits="Master_Library_CategoryBudgetDemo" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentHR" runat="server">
  <h2>Task budgets</h2>
  <asp:DropDownList ID="ddlProject" runat="server" onchange="loadBudgets()" />
  <a id="Image1" runat="server"></a>
  <table id="tblBudget"></table>
  <script type="text/javascript">
    function el(id) { return document.getElementById(id); }
    function project() { return parseInt(el('<%= ddlProject.ClientID %>').value); }
    function row(r) {
      var tr = document.createElement('tr'), pad = new Array(parseInt(r.LevelId)).join('&nbsp;&nbsp;&nbsp;');
      tr.innerHTML = '<td>' + pad + (r.NodeType == 'Group' ? '<a href="#" onclick="return expand(this, ' + r.Id + ')">+</a> ' : '') + r.Task_Name + '</td><td>' + r.NodeType +
        '</td><td>' + r.Budget_Amt + '</td><td>' + r.Budget_Approved + '</td><td>' + r.Budget_Allocated + '</td><td>' + r.Budget_Balance + '</td>';
      return tr;
    }
    function loadBudgets() {
      el('tblBudget').innerHTML = '';
      if (!project()) return;
      PageMethods.GetAllData(project(), 0, function (rows) {
        el('tblBudget').innerHTML = '<tr><th>Task</th><th>Type</th><th>Budget</th><th>Approved</th><th>Released</th><th>Balance</th></tr>';
        rows.forEach(function (r) { el('tblBudget').appendChild(row(r)); });
      });
    }
    function expand(link, parent) {
      var tr = link.parentNode.parentNode;
      link.removeAttribute('onclick'); link.textContent = '-';
      PageMethods.GetAllData(project(), parent, function (rows) {
        rows.reverse().forEach(function (r) { tr.parentNode.insertBefore(row(r), tr.nextSibling); });
      });
      return false;
    }
  </script>
</asp:Content>
