<%@ Page Language="C#" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="EngineeringReports" %>
<%@ Register Src="~/UserControls/UCHighriseEngineeringTreeview_ContextMenu.ascx" TagPrefix="uc" TagName="TaskTree" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <asp:UpdatePanel ID="uppnlTaskReport" runat="server">
    <ContentTemplate>
      <h2>Engineering reports</h2>
      <div id="lblMessage" runat="server" visible="false"></div>
      <asp:DropDownList ID="ddlProjectList" runat="server" AutoPostBack="true" />
      <a id="Image1" runat="server"></a>
      <div id="Div1" runat="server"><uc:TaskTree ID="tvw" runat="server" /></div>
      <div id="divDetails" runat="server">
        <asp:Label ID="lblTaskDetails" runat="server" Text="All" />
        <asp:RadioButtonList ID="rbtnReportList" runat="server" AutoPostBack="true">
          <asp:ListItem Value="1" Text="Task Details" />
          <asp:ListItem Value="2" Text="Material Requirements Taskwise" />
          <asp:ListItem Value="3" Text="Labour Requirements Taskwise" />
          <asp:ListItem Value="4" Text="Equipment Requirements Taskwise" />
          <asp:ListItem Value="5" Text="Total Estimate Taskwise" />
          <asp:ListItem Value="6" Text="Material Variation" />
          <asp:ListItem Value="7" Text="Item Rate" />
          <asp:ListItem Value="8" Text="Dependencies" />
          <asp:ListItem Value="9" Text="Material Consumption BuiltUp Area Wise" />
          <asp:ListItem Value="10" Text="Material Cost Breakup" />
          <asp:ListItem Value="11" Text="Direct Cost Breakup for various Tasks" />
          <asp:ListItem Value="12" Text="Labour Cost Breakup" />
          <asp:ListItem Value="13" Text="Task Category Variance" />
          <asp:ListItem Value="14" Text="Task Category Variance  -Summary" />
          <asp:ListItem Value="15" Text="Material / Labour Category Variance" />
          <asp:ListItem Value="16" Text="Material / Labour Category Variance Details" />
        </asp:RadioButtonList>
        <div id="divBuiltUpArea" runat="server" visible="false"><asp:TextBox ID="txtBuiltUpArea" runat="server" /></div>
        <div id="divchkShowBasic" runat="server" visible="false"><asp:CheckBox ID="chkShowBasic" runat="server" Text="Show amount without tax" /></div>
        <div id="divCatgory" runat="server" visible="false">
          <asp:Label ID="lblCategory" runat="server" Text="Category" />
          <asp:DropDownList ID="ddlCategory" runat="server" />
        </div>
        <asp:UpdatePanel ID="uppnlfilter" runat="server">
          <ContentTemplate>
            <div id="divDetail" runat="server">
              <asp:Label ID="lblApply" runat="server" Text="Apply filter" />
              <asp:CheckBox ID="chkApply" runat="server" AutoPostBack="true" />
              <asp:Label ID="lblDateType" runat="server" Text="Date type" Enabled="false" />
              <asp:DropDownList ID="ddlDateType" runat="server" Enabled="false" />
              <asp:Label ID="lblStatus" runat="server" Text="Status" Enabled="false" />
              <asp:CheckBoxList ID="chklistStatus" runat="server" Enabled="false">
                <asp:ListItem Value="4" Text="Started" />
                <asp:ListItem Value="5" Text="Completed" />
                <asp:ListItem Value="1,2,3" Text="Non Started" />
              </asp:CheckBoxList>
              <asp:Label ID="lblFromDate" runat="server" Text="From" Enabled="false" />
              <asp:TextBox ID="txtFromDate_TaskVar" runat="server" Enabled="false" />
              <asp:RegularExpressionValidator ID="RegularExpressionValidator5" runat="server" ControlToValidate="txtFromDate_TaskVar" ValidationExpression="\d{1,2}/\d{1,2}/\d{4}.*" ErrorMessage="Invalid date" />
              <asp:RegularExpressionValidator ID="RegularExpressionValidator6" runat="server" ControlToValidate="txtFromDate_TaskVar" ValidationExpression="[^<>]*" ErrorMessage="Invalid date" />
              <asp:Label ID="lblToDate" runat="server" Text="To" Enabled="false" />
              <asp:TextBox ID="txtToDate_TaskVar" runat="server" Enabled="false" />
              <asp:RegularExpressionValidator ID="RegularExpressionValidator7" runat="server" ControlToValidate="txtToDate_TaskVar" ValidationExpression="\d{1,2}/\d{1,2}/\d{4}.*" ErrorMessage="Invalid date" />
              <asp:RegularExpressionValidator ID="RegularExpressionValidator8" runat="server" ControlToValidate="txtToDate_TaskVar" ValidationExpression="[^<>]*" ErrorMessage="Invalid date" />
            </div>
          </ContentTemplate>
        </asp:UpdatePanel>
        <div id="divDateSelection" runat="server" visible="false">
          <asp:RadioButton ID="rdoPlanDate" runat="server" GroupName="PlanDate" Text="Planned start" />
          <asp:RadioButton ID="rdoPlanFinish" runat="server" GroupName="PlanDate" Text="Planned finish" />
          <asp:TextBox ID="txtFromDate" runat="server" />
          <asp:ImageButton ID="imgBFromButton" runat="server" AlternateText="From" />
          <ajaxToolkit:CalendarExtender ID="CalendarExtender1" runat="server" TargetControlID="txtFromDate" PopupButtonID="imgBFromButton" Format="dd/MM/yyyy" />
          <asp:RegularExpressionValidator ID="RegularExpressionValidator1" runat="server" ControlToValidate="txtFromDate" ValidationExpression="\d{1,2}/\d{1,2}/\d{4}.*" ErrorMessage="Invalid date" />
          <asp:RegularExpressionValidator ID="RegularExpressionValidator2" runat="server" ControlToValidate="txtFromDate" ValidationExpression="[^<>]*" ErrorMessage="Invalid date" />
          <asp:TextBox ID="txtToDate" runat="server" />
          <asp:ImageButton ID="imgBToButton" runat="server" AlternateText="To" />
          <ajaxToolkit:CalendarExtender ID="CalendarExtender2" runat="server" TargetControlID="txtToDate" PopupButtonID="imgBToButton" Format="dd/MM/yyyy" />
          <asp:RegularExpressionValidator ID="RegularExpressionValidator3" runat="server" ControlToValidate="txtToDate" ValidationExpression="\d{1,2}/\d{1,2}/\d{4}.*" ErrorMessage="Invalid date" />
          <asp:RegularExpressionValidator ID="RegularExpressionValidator4" runat="server" ControlToValidate="txtToDate" ValidationExpression="[^<>]*" ErrorMessage="Invalid date" />
        </div>
        <asp:LinkButton ID="imgbtnPrint" runat="server" Text="View" />
        <asp:Button ID="btnexcel" runat="server" Text="Excel" />
        <asp:LinkButton ID="btnReset" runat="server" Text="Reset" Visible="false" />
      </div>
      <asp:HiddenField ID="hdSelectedItem" runat="server" />
      <asp:HiddenField ID="hdTaskNo" runat="server" Value="0" />
      <asp:HiddenField ID="hdTaskName" runat="server" />
      <asp:HiddenField ID="hdTreeId" runat="server" />
      <asp:HiddenField ID="hdLibno" runat="server" />
      <asp:HiddenField ID="hdProjno" runat="server" />
      <asp:HiddenField ID="hdnNodeValuePath" runat="server" />
      <asp:HiddenField ID="hdnSearchNodeTreeID" runat="server" Value="-1" />
      <asp:HiddenField ID="hdreporttitle" runat="server" />
      <asp:HiddenField ID="hdnselectedtaskgroup" runat="server" />
    </ContentTemplate>
    <Triggers><asp:PostBackTrigger ControlID="imgbtnPrint" /></Triggers>
  </asp:UpdatePanel>
  <asp:UpdateProgress ID="UpdateProgressTaskReport" runat="server" AssociatedUpdatePanelID="uppnlTaskReport"><ProgressTemplate>Please wait...</ProgressTemplate></asp:UpdateProgress>
  <script type="text/javascript">
    function pageLoadSearch() { }
    function MaintainScrollPosition() { }
    function ExportExcel(r) {
      if (!r.IsSuccess) { alert(r.ClientMessage || 'Export failed'); return; }
      for (var i = 0; i < r.ExportExcelFileList.length; i++) window.open('../' + r.ExportExcelFileList[i].FileNmae);
    }
  </script>
</asp:Content>
