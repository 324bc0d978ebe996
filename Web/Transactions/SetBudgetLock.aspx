<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="Transactions_SetBudgetLock" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <h2>Budget lock</h2>
  <asp:HiddenField ID="hdnRoleID" runat="server" />
  <asp:HiddenField ID="hdnGUID" runat="server" />
  <input type="text" id="txtProject" /> <input type="button" value="Search" onclick="loadProjects(0)" />
  <span id="spnMessage"></span>
  <table id="tblProjects"></table>
  <input type="button" value="Previous" onclick="loadProjects(page - 1)" /> <span id="spnPage"></span> <input type="button" value="Next" onclick="loadProjects(page + 1)" />
  <script type="text/javascript">
    var page = 0, size = 10, total = 0;
    function el(id) { return document.getElementById(id); }
    function loadProjects(index) {
      if (index < 0 || (index > 0 && index * size >= total)) return;
      PageMethods.GetProjectList(el('<%= hdnRoleID.ClientID %>').value, index, size, el('txtProject').value, parseInt(el('<%= hdnGUID.ClientID %>').value), function (json) {
        var ds = JSON.parse(json), html = '<tr><th>Project</th><th>Budget lock</th></tr>';
        page = index; total = ds.Table1[0].TotalRecords;
        ds.Table.forEach(function (r) {
          html += '<tr><td>' + r.ProjNM + '</td><td><input type="checkbox" ' + (r.Use_BudgetLock == 4 ? 'checked="checked" ' : '') + 'onclick="setLock(' + r.ProjNo + ', this.checked)" /></td></tr>';
        });
        el('tblProjects').innerHTML = html;
        el('spnPage').textContent = 'Page ' + (page + 1) + ' of ' + Math.max(1, Math.ceil(total / size));
      });
    }
    function setLock(projNo, locked) {
      PageMethods.UpdateStatusdest(String(projNo), locked ? '4' : '0', el('<%= hdnGUID.ClientID %>').value, function (json) {
        var r = JSON.parse(json);
        el('spnMessage').textContent = r.Result == 'Success' ? 'Budget lock saved' : r.ErrorDescription;
      });
    }
    loadProjects(0);
  </script>
</asp:Content>
