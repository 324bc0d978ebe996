<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="Master_Library_Project" Culture="en-GB" UICulture="en-GB" %>
<%@ Register Src="~/UserControls/Pager.ascx" TagPrefix="uc" TagName="Pager" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <asp:UpdatePanel ID="upproj" runat="server">
    <ContentTemplate>
      <asp:ValidationSummary ID="ValidationSummary1" runat="server" ValidationGroup="Project" />
      <div id="divList" runat="server">
        <h2>Projects</h2>
        <asp:TextBox ID="txtSearchName" runat="server" AutoPostBack="true" />
        <ajaxToolkit:TextBoxWatermarkExtender ID="wtProject" runat="server" TargetControlID="txtSearchName" WatermarkText="Search project" />
        <asp:ImageButton ID="btnSearch" runat="server" AlternateText="Search" ImageUrl="~/Images/search.png" />
        <asp:Button ID="imgbtnNew" runat="server" Text="New" UseSubmitBehavior="false" />
        <asp:LinkButton ID="btnexcel" runat="server" Text="Excel" OnClick="btnexcel_Click" />
        <asp:GridView ID="gvProjects" runat="server" AutoGenerateColumns="false">
          <Columns>
            <asp:TemplateField HeaderText="No">
              <ItemTemplate><asp:Label ID="lblProjectId" runat="server" Text='<%# Eval("ProjNo") %>' /></ItemTemplate>
            </asp:TemplateField>
            <asp:TemplateField HeaderText="Project">
              <ItemTemplate><asp:Label ID="lblProjectName" runat="server" Text='<%# Eval("ProjNM") %>' /></ItemTemplate>
            </asp:TemplateField>
            <asp:TemplateField>
              <ItemTemplate>
                <asp:LinkButton ID="lnkEdit" runat="server" CommandName="Edit" Text="Edit" />
                <asp:LinkButton ID="lnkDelete" runat="server" CommandName="Delete" Text="Delete" />
              </ItemTemplate>
            </asp:TemplateField>
          </Columns>
        </asp:GridView>
        <uc:Pager ID="GridViewPager1" runat="server" />
      </div>
      <div id="divAdd" runat="server" visible="false">
        <asp:Button ID="imgbtnCancel" runat="server" Text="Back" UseSubmitBehavior="false" />
        <asp:Panel ID="pnlProjectHead" runat="server">Project <asp:Image ID="imgHideShow" runat="server" /></asp:Panel>
        <asp:Panel ID="pnlProjectDetails" runat="server">
          <asp:TextBox ID="txtName" runat="server" />
          <asp:RequiredFieldValidator ID="RequiredFieldValidator2" runat="server" ControlToValidate="txtName" ErrorMessage="Please enter project name" ValidationGroup="Project" EnableClientScript="false" />
          <asp:TextBox ID="txtshorname" runat="server" />
          <asp:DropDownList ID="ddlCompany" runat="server" />
          <asp:CustomValidator ID="cvalidCompany" runat="server" ControlToValidate="ddlCompany" ErrorMessage="Please Select Company" ValidationGroup="Project" />
          <div id="LibDIv" runat="server">
            <asp:DropDownList ID="ddlLibrary" runat="server" AutoPostBack="true" />
            <asp:CustomValidator ID="cvalidLibrary" runat="server" ControlToValidate="ddlLibrary" ErrorMessage="Please Select Library" ValidationGroup="Project" />
          </div>
          <asp:CheckBox ID="chkExiProject" runat="server" AutoPostBack="true" />
          <asp:Label ID="lblcopyprj" runat="server" Text="Existing project" />
          <ul>
            <li id="LIExiProject" runat="server" visible="false">
              <asp:DropDownList ID="ddlProjects" runat="server" AutoPostBack="true" />
              <asp:Label ID="lblprojname" runat="server" />
            </li>
          </ul>
          <asp:DropDownList ID="ddlState" runat="server" />
          <asp:CustomValidator ID="cvalidState" runat="server" ControlToValidate="ddlState" ErrorMessage="Please Select State" ValidationGroup="Project" />
          <asp:TextBox ID="txtJobNo" runat="server" />
          <asp:TextBox ID="txtSiteContactNo" runat="server" />
          <asp:TextBox ID="txtArchitect" runat="server" />
          <asp:TextBox ID="txtStructuralConsultant" runat="server" />
          <asp:TextBox ID="txtEngineerInCharge" runat="server" />
          <asp:DropDownList ID="ddlCategory1" runat="server" />
          <asp:DropDownList ID="ddlCategory2" runat="server" />
          <asp:TextBox ID="txtProjectAddress" runat="server" TextMode="MultiLine" />
          <asp:CheckBox ID="chkbudgetlock" runat="server" Text="Budget lock" />
        </asp:Panel>
        <ajaxToolkit:CollapsiblePanelExtender ID="ProjectCPExtender" runat="server" TargetControlID="pnlProjectDetails" ExpandControlID="pnlProjectHead" CollapseControlID="pnlProjectHead" />
        <asp:Panel ID="pnlLegalHead" runat="server">Legal <asp:Image ID="imgHideShow1" runat="server" /></asp:Panel>
        <asp:Panel ID="pnlLegalDetail" runat="server">
          <asp:TextBox ID="txtSanctionNo" runat="server" />
          <asp:TextBox ID="txtSanctionDate" runat="server" />
          <a id="imgSanctionDate" runat="server">date</a>
          <ajaxToolkit:CalendarExtender ID="CalendarExtender1" runat="server" TargetControlID="txtSanctionDate" PopupButtonID="imgSanctionDate" Format="dd/MM/yyyy" />
          <asp:RegularExpressionValidator ID="RegularExpressionValidator1" runat="server" ControlToValidate="txtSanctionDate" ValidationExpression="\d{2}/\d{2}/\d{4}" ErrorMessage="Date as dd/MM/yyyy" ValidationGroup="Project" />
          <asp:RegularExpressionValidator ID="RegularExpressionValidator4" runat="server" ControlToValidate="txtSanctionDate" ValidationExpression="[0-9/]*" ErrorMessage="Date as dd/MM/yyyy" ValidationGroup="Project" />
          <asp:TextBox ID="txtStartDate" runat="server" />
          <a id="imgStartDate" runat="server">date</a>
          <ajaxToolkit:CalendarExtender ID="calStartDate" runat="server" TargetControlID="txtStartDate" PopupButtonID="imgStartDate" Format="dd/MM/yyyy" />
          <asp:RegularExpressionValidator ID="RegularExpressionValidator2" runat="server" ControlToValidate="txtStartDate" ValidationExpression="\d{2}/\d{2}/\d{4}" ErrorMessage="Date as dd/MM/yyyy" ValidationGroup="Project" />
          <asp:RegularExpressionValidator ID="RegularExpressionValidator3" runat="server" ControlToValidate="txtStartDate" ValidationExpression="[0-9/]*" ErrorMessage="Date as dd/MM/yyyy" ValidationGroup="Project" />
          <asp:TextBox ID="txtFinishDate" runat="server" />
          <a id="imgFinishDate" runat="server">date</a>
          <ajaxToolkit:CalendarExtender ID="CalendarExtender2" runat="server" TargetControlID="txtFinishDate" PopupButtonID="imgFinishDate" Format="dd/MM/yyyy" />
          <asp:RegularExpressionValidator ID="RegularExpressionValidator5" runat="server" ControlToValidate="txtFinishDate" ValidationExpression="\d{2}/\d{2}/\d{4}" ErrorMessage="Date as dd/MM/yyyy" ValidationGroup="Project" />
          <asp:RegularExpressionValidator ID="RegularExpressionValidator6" runat="server" ControlToValidate="txtFinishDate" ValidationExpression="[0-9/]*" ErrorMessage="Date as dd/MM/yyyy" ValidationGroup="Project" />
          <asp:TextBox ID="txtVatNo" runat="server" />
          <asp:TextBox ID="txtECCNo" runat="server" />
          <asp:TextBox ID="txtCSTNo" runat="server" />
          <asp:TextBox ID="txtLegalAddress" runat="server" TextMode="MultiLine" />
        </asp:Panel>
        <ajaxToolkit:CollapsiblePanelExtender ID="LegalCPExtender" runat="server" TargetControlID="pnlLegalDetail" ExpandControlID="pnlLegalHead" CollapseControlID="pnlLegalHead" />
        <asp:Panel ID="pnlAreaHead" runat="server">Area <asp:Image ID="imgHideShow2" runat="server" /></asp:Panel>
        <asp:Panel ID="pnlAreaDetail" runat="server">
          <asp:TextBox ID="txtPlotArea" runat="server" />
          <asp:TextBox ID="txtBuiltupArea" runat="server" />
          <asp:TextBox ID="txtCarpetArea" runat="server" />
          <asp:TextBox ID="txtSaleableArea" runat="server" />
          <asp:TextBox ID="txtFSI" runat="server" />
          <asp:TextBox ID="txtTDR" runat="server" />
          <asp:TextBox ID="txtRERARegNo" runat="server" />
          <asp:TextBox ID="txtRERARegDate" runat="server" />
          <a id="imgRERARegDate" runat="server">date</a>
          <ajaxToolkit:CalendarExtender ID="CalendarExtender3" runat="server" TargetControlID="txtRERARegDate" PopupButtonID="imgRERARegDate" Format="dd/MM/yyyy" />
          <asp:RegularExpressionValidator ID="RegularExpressionValidator7" runat="server" ControlToValidate="txtRERARegDate" ValidationExpression="\d{2}/\d{2}/\d{4}" ErrorMessage="Date as dd/MM/yyyy" ValidationGroup="Project" />
          <asp:RegularExpressionValidator ID="RegularExpressionValidator8" runat="server" ControlToValidate="txtRERARegDate" ValidationExpression="[0-9/]*" ErrorMessage="Date as dd/MM/yyyy" ValidationGroup="Project" />
          <asp:TextBox ID="txtLegalAdv" runat="server" />
          <asp:DropDownList ID="ddlProjectStatus" runat="server" />
          <asp:DropDownList ID="ddlLocalBody" runat="server" />
          <asp:TextBox ID="txtPlotSpec" runat="server" />
        </asp:Panel>
        <ajaxToolkit:CollapsiblePanelExtender ID="CollapsiblePanelExtender3" runat="server" TargetControlID="pnlAreaDetail" ExpandControlID="pnlAreaHead" CollapseControlID="pnlAreaHead" />
        <asp:LinkButton ID="imgbtnSave" runat="server" Text="Save" />
        <asp:LinkButton ID="imgbtnReset" runat="server" Text="Reset" />
        <asp:LinkButton ID="Button1" runat="server" Text="Close" OnClientClick="window.history.back(); return false;" />
      </div>
      <asp:HiddenField ID="hdProjectNo" runat="server" />
      <asp:HiddenField ID="hdTaskNo" runat="server" />
      <asp:HiddenField ID="hdTaskId" runat="server" />
      <asp:HiddenField ID="hdSelectedDummyNo" runat="server" />
      <asp:HiddenField ID="hdSearch" runat="server" />
      <asp:HiddenField ID="hdTreeID" runat="server" />
      <asp:HiddenField ID="hdNodePath" runat="server" />
      <asp:HiddenField ID="hdNodeSelected" runat="server" />
      <asp:HiddenField ID="hdName" runat="server" />
      <asp:HiddenField ID="hdnSelectedNodeNo" runat="server" />
      <asp:HiddenField ID="hdnNodeValuePath" runat="server" />
      <asp:HiddenField ID="hdnChildCount" runat="server" />
      <asp:HiddenField ID="hdnNodeType" runat="server" />
    </ContentTemplate>
  </asp:UpdatePanel>
  <asp:UpdateProgress ID="UpdateProject" runat="server" AssociatedUpdatePanelID="upproj"><ProgressTemplate>Please wait...</ProgressTemplate></asp:UpdateProgress>
  <script type="text/javascript">
    function swal(o) { alert(o.text); }
    function updateTbl() { }
    function ExportExcel(r) {
      if (r.IsSuccess) { for (var i = 0; i < r.ExportExcelFileList.length; i++) window.open('../' + r.ExportExcelFileList[i].FileNmae); }
      else alert(r.ClientMessage || 'Export failed');
    }
  </script>
</asp:Content>
