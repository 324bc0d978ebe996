<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="Transactions_TaskEstimateApproval" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <h2>Task estimate approval</h2>
  <asp:DropDownList ID="ddlProject" runat="server" onchange="loadTasks(0);" />
  <span id="lblMessage"></span>
  <table id="tblTasks" border="1">
    <thead><tr><th></th><th>Tree id</th><th>Task</th><th>Volume of work</th><th>Unit</th><th>Estimated cost</th><th>Approved</th><th>Approved by</th><th>Approved on</th></tr></thead>
    <tbody></tbody>
  </table>
  <input type="button" id="btnPrevious" value="Previous" onclick="loadTasks(pageIndex - 1);" />
  <span id="lblPage"></span>
  <input type="button" id="btnNext" value="Next" onclick="loadTasks(pageIndex + 1);" />
  <input type="button" id="btnApprove" value="Approve" onclick="approveUnapprove(1);" />
  <input type="button" id="btnUnapprove" value="Unapprove" onclick="approveUnapprove(0);" />
  <script type="text/javascript">
    var pageIndex = 0, pageSize = 20;
    function el(id) { return document.getElementById(id); }
    function projectNo() { return el('<%= ddlProject.ClientID %>').value; }
    function loadTasks(index) {
      var body = el('tblTasks').tBodies[0];
      body.innerHTML = '';
      if (projectNo() == '0' || index < 0) return;
      PageMethods.GetTaskEstimateApproval(projectNo(), '', index, pageSize, function (json) {
        var rows = JSON.parse(json), total = rows.length > 0 ? rows[0].TotalRecords : 0;
        if (index > 0 && rows.length == 0) return;
        pageIndex = index;
        for (var i = 0; i < rows.length; i++) {
          var r = rows[i], tr = body.insertRow(-1), values = [r.Tree_Id, r.TaskNm, r.VolOfWork, r.Unit_Name, r.Estimated_Cost, r.Approve_Status == 1 ? 'Yes' : 'No', r.Approved_By, r.Approved_On];
          tr.insertCell(-1).innerHTML = '<input type="checkbox" name="chkTask" value="' + r.TaskNo + '" />';
          for (var c = 0; c < values.length; c++) tr.insertCell(-1).textContent = values[c] == null ? '' : values[c];
        }
        el('lblPage').textContent = 'Page ' + (pageIndex + 1) + ' of ' + Math.max(1, Math.ceil(total / pageSize));
      }, function (err) { el('lblMessage').textContent = err.get_message(); });
    }
    function approveUnapprove(status) {
      var boxes = document.getElementsByName('chkTask'), tasks = [];
      for (var i = 0; i < boxes.length; i++) if (boxes[i].checked) tasks.push(boxes[i].value);
      PageMethods.ApproveUnapprove(tasks.join(','), projectNo(), 0, '', '0', 0, status, 0, function (msg) {
        el('lblMessage').textContent = msg; loadTasks(pageIndex);
      }, function (err) { el('lblMessage').textContent = err.get_message(); });
    }
  </script>
</asp:Content>
