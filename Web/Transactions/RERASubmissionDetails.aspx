<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="Transactions_RERASubmissionDetails" EnableEventValidation="false" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <h2>RERA submission details</h2>
  <span id="lblSuccessMessage" runat="server"></span>
  <span id="lblErrMessage" runat="server"></span>
  <asp:Label ID="lblName" runat="server" Text="Project" />
  <asp:DropDownList ID="ddlProject" runat="server" onchange="loadDetails()" />
  <div id="divwaitInProgress1" runat="server" style="display: none">Please wait...</div>
  <div id="divDetails" runat="server">
    <table id="tblStages"></table>
    <input type="button" value="Save submission" onclick="saveDetails()" />
  </div>
  <script type="text/javascript">
    var stages = [];
    function el(id) { return document.getElementById(id); }
    function post(url, args, done) {
      fetch(url, { method: 'POST', headers: { 'Content-Type': 'application/json; charset=utf-8' }, body: JSON.stringify(args) })
        .then(function (r) { return r.json(); }).then(function (r) { done(r.d); });
    }
    function loadDetails() {
      post('RERASubmissionDetails.aspx/GetSubmitionDetailsData', { intProjID: el('<%= ddlProject.ClientID %>').value }, function (json) {
        stages = json ? JSON.parse(json) : [];
        el('tblStages').innerHTML = stages.map(function (r) {
          return '<tr>' + Object.keys(r).map(function (k) { return '<td>' + (r[k] == null ? '' : r[k]) + '</td>'; }).join('') + '</tr>';
        }).join('');
      });
    }
    function saveDetails() {
      var details = stages.map(function (r) {
        return r.Stage_ID == null ? { Stage: r.Building_Name } : { Stage: r.Stage, Building_Id: String(r.Building_Id), Stage_ID: String(r.Stage_ID), Total_Tasks: r.Task_Count,
          Complete_Tasks: r.Task_Completed, Estimated_Cost: r.Estimation_Total, Actual_Cost: r.Estimation_Completed };
      });
      post('RERASubmissionDetails.aspx/RERASubmitHeaderInsert', { objReraObject: { ProjID: el('<%= ddlProject.ClientID %>').value, RERADetails: details } }, function (msg) {
        el('<%= lblSuccessMessage.ClientID %>').textContent = msg || 'Saved';
      });
    }
    window.onload = function () {
      post('../RERASubmission.aspx/GetProjectList', {}, function (json) {
        var list = el('<%= ddlProject.ClientID %>');
        JSON.parse(json).forEach(function (p) { list.add(new Option(p.ProjNM, p.ProjNo)); });
        loadDetails();
      });
    };
  </script>
</asp:Content>
