<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="RERASubmission" EnableEventValidation="false" %>
<%@ Register Src="~/UserControls/Pager.ascx" TagPrefix="uc" TagName="Pager" %>
<%@ Register Src="~/UserControls/FileAttachment.ascx" TagPrefix="uc" TagName="FileAttachment" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <h2>RERA submission</h2>
  <span id="lblSuccessMessage" runat="server"></span>
  <span id="lblErrMessage" runat="server"></span>
  <asp:HiddenField ID="hdnSubmissionIds" runat="server" />
  <asp:HiddenField ID="hdguid" runat="server" />
  <asp:Label ID="lblName" runat="server" Text="Project" />
  <asp:DropDownList ID="ddlProject" runat="server" onchange="loadSubmissions()" />
  <div id="divDetails" runat="server">
    <input type="button" value="New submission" onclick="call('NewRERASubmission', { intProjID: project() })" />
    <input type="button" value="Approve" onclick="call('UpdateRERASubmissionStatus', { intStatusID: 1, SubmissionIds: ids() })" />
    <input type="button" value="Submit" onclick="call('SubmitRERA', { SubmissionIds: ids() })" />
    <input type="button" value="Export to Excel" onclick="call('ExportToExcel', { intProjID: project() })" />
    <asp:LinkButton ID="lnk_btnUploadDocs" runat="server" Text="Upload documents" OnClientClick="return openAttachment(ids().split(',')[0], 'RERA', 55);" />
    <asp:UpdatePanel ID="UpdTable" runat="server">
      <ContentTemplate><table id="tblRERA"></table></ContentTemplate>
    </asp:UpdatePanel>
    <uc:Pager ID="GridViewPager1" runat="server" />
    <uc:FileAttachment ID="DocUpload1" runat="server" />
  </div>
  <script type="text/javascript">
    function el(id) { return document.getElementById(id); }
    function project() { return el('<%= ddlProject.ClientID %>').value; }
    function ids() { var s = ''; document.querySelectorAll('#tblRERA input:checked').forEach(function (c) { s += c.value + ','; }); el('<%= hdnSubmissionIds.ClientID %>').value = s; return s; }
    function post(method, args, done) {
      fetch('RERASubmission.aspx/' + method, { method: 'POST', headers: { 'Content-Type': 'application/json; charset=utf-8' }, body: JSON.stringify(args) })
        .then(function (r) { return r.json(); }).then(function (r) { done(r.d); });
    }
    function call(method, args) { post(method, args, function (msg) { var label = el('<%= lblSuccessMessage.ClientID %>'); label.textContent = msg; label.style.display = ''; loadSubmissions(); }); }
    function loadSubmissions() {
      post('GetRERA_Submission', { intProjID: project() || 0 }, function (json) {
        var rows = JSON.parse(json), html = '';
        rows.forEach(function (r, i) {
          html += '<tr>' + (i == 0 ? '<th></th>' : '<td><input type="checkbox" value="' + r.Submission_Id + '" /></td>');
          for (var k in r) if (k != 'Submission_Id') html += (i == 0 ? '<th>' : '<td>') + r[k] + (i == 0 ? '</th>' : '</td>');
          html += '</tr>';
        });
        el('tblRERA').innerHTML = html;
      });
    }
    window.onload = function () {
      post('GetProjectList', {}, function (json) {
        var list = el('<%= ddlProject.ClientID %>');
        JSON.parse(json).forEach(function (p) { list.add(new Option(p.ProjNM, p.ProjNo)); });
        loadSubmissions();
      });
    };
  </script>
</asp:Content>
