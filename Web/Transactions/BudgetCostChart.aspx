<%@ Page Language="VB" AutoEventWireup="true" MasterPageFile="~/MasterForBudget.master" Inherits="AdminToolSpace.PageBase" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentBudget" runat="server">
  <h2>Estimated and actual cost of the chosen task</h2>
  <table id="tblEstimated"></table>
  <table id="tblActual"></table>
  <script type="text/javascript">
    // The chart service reads the task the tree's node selection keeps in the session.
    function showCost(strMethod, strTable, strCaption) {
      var request = new XMLHttpRequest();
      request.open('POST', '<%= ResolveUrl("~/HighchartService.asmx/") %>' + strMethod);
      request.setRequestHeader('Content-Type', 'application/json; charset=utf-8');
      request.onload = function () {
        var rows = JSON.parse(request.responseText).d;
        var strHtml = '<caption>' + strCaption + '</caption><tr><th>Task</th><th>Material</th><th>Labour</th><th>Equipment</th></tr>';
        for (var i = 0; i < rows.length; i++)
          strHtml += '<tr><td>' + String(rows[i].TASKNM).replace(/&/g, '&amp;').replace(/</g, '&lt;') + '</td><td>' + rows[i].Material + '</td><td>' + rows[i].Labour + '</td><td>' + rows[i].Equipment + '</td></tr>';
        document.getElementById(strTable).innerHTML = strHtml;
      };
      request.send('{}');
    }
    if ('<%= Session("TaskNo") %>' != '') {
      showCost('GetEstCostBreakup', 'tblEstimated', 'Estimated');
      showCost('GetActualCostBreakup', 'tblActual', 'Actual');
    }
  </script>
</asp:Content>
