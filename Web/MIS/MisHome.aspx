<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="MIS_MisHome" EnableEventValidation="false" %>
<%@ Register Src="~/UserControls/WbsTreePopUpQC.ascx" TagPrefix="uc" TagName="WbsTree" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <h2>MIS</h2>
  <div id="lblSuccessMsg" runat="server"></div>
  <asp:UpdatePanel ID="upMessage" runat="server"><ContentTemplate><div id="lblErrorMsg" runat="server"></div></ContentTemplate></asp:UpdatePanel>
  <asp:DropDownList ID="ddlProject" runat="server" onchange="document.getElementById('ctl00_contentMain_hdProjectId').value = this.value;" />
  <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="ddlProject" InitialValue="0" ErrorMessage="Select project" />
  <asp:UpdatePanel ID="upWBS" runat="server">
    <ContentTemplate>
      <asp:ImageButton ID="imgbtnWBSFilter" runat="server" AlternateText="WBS" CausesValidation="false" />
      <asp:Label ID="lblWBSFilterInfo" runat="server" />
      <uc:WbsTree ID="WbsTreePopUpQC1" runat="server" />
      <asp:HiddenField ID="hdProjectId" runat="server" />
      <asp:HiddenField ID="hdnWBSFilterInfo" runat="server" />
      <asp:HiddenField ID="hdTreeId" runat="server" />
      <asp:HiddenField ID="hd_TreeName" runat="server" />
      <asp:HiddenField ID="hdLibNo" runat="server" />
    </ContentTemplate>
  </asp:UpdatePanel>
  <input type="button" value="Show tasks" onclick="showTasks()" />
  <table id="tblTasks"></table>
  <script type="text/javascript">
    // The project's tasks under the chosen WBS node (all when none is chosen) with their dates and progress.
    function showTasks() {
      PageMethods.GetTaskForPlanning(+document.getElementById('<%= hdProjectId.ClientID %>').value, document.getElementById('<%= hdTreeId.ClientID %>').value, '', '', function (result) {
        var strHtml = '<tr><th>Code</th><th>Task</th><th>Start</th><th>End</th><th>Days</th><th>Progress</th><th>Status</th></tr>';
        for (var i = 0; i < result.tasks.length; i++) {
          var task = result.tasks[i];
          strHtml += '<tr><td>' + task.code + '</td><td>' + String(task.name).replace(/&/g, '&amp;').replace(/</g, '&lt;') + '</td><td>' + new Date(task.start).toLocaleDateString('en-GB') +
            '</td><td>' + new Date(task['end']).toLocaleDateString('en-GB') + '</td><td>' + task.duration + '</td><td>' + task.progress + '%</td><td>' + task.status + '</td></tr>';
        }
        document.getElementById('tblTasks').innerHTML = strHtml;
      });
    }
    PageMethods.getProjectListByName(function (json) {
      var list = document.getElementById('<%= ddlProject.ClientID %>'), rows = JSON.parse(json);
      list.options.length = 0; list.options.add(new Option('--Select project--', '0'));
      for (var i = 0; i < rows.length; i++) list.options.add(new Option(rows[i].ProjNM, rows[i].ProjNo));
    });
  </script>
</asp:Content>
