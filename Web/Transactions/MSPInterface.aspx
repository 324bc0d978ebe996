<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="Transactions_MSPInterface" %>
<%@ Register Src="~/UserControls/UCHighriseEngineeringTreeview_ContextMenu.ascx" TagPrefix="uc" TagName="TaskTree" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <h2>MS Project interface</h2>
  <div id="lblMessage" runat="server" visible="false"></div>
  <div id="lblErrorMessage" runat="server" visible="false"></div>
  <asp:DropDownList ID="ddlProject" runat="server" AutoPostBack="true" />
  <a id="Image1" runat="server"></a>
  <uc:TaskTree ID="tvw" runat="server" />
  <div id="divDetails" runat="server" visible="false">
    <asp:TextBox ID="txtTaskName" runat="server" ReadOnly="true" />
  </div>
  <asp:RadioButtonList ID="rbtLstType" runat="server" RepeatDirection="Horizontal">
    <asp:ListItem Value="XML" Text="MS Project XML" Selected="True" />
    <asp:ListItem Value="XLS" Text="Excel" />
  </asp:RadioButtonList>
  <asp:Button ID="imgbtnExport" runat="server" Text="Export" />
  <asp:Button ID="imgbtnSavePath" runat="server" Text="Save path" />
  <div id="divImport" runat="server">
    <asp:FileUpload ID="MSPFileUpload" runat="server" />
    <asp:Button ID="imgBtnImport" runat="server" Text="Import tasks (.xlsx)" />
    <asp:Button ID="imageUpdateHighrise" runat="server" Text="Update Highrise from MSP XML" />
    <asp:Button ID="imgUpdateMSP" runat="server" Text="Update MSP XML from progress" />
    <asp:Button ID="btnCancel" runat="server" Text="Cancel" />
  </div>
  <asp:HiddenField ID="HdTaskID" runat="server" />
  <asp:HiddenField ID="hdSelectedNode" runat="server" />
  <asp:HiddenField ID="hdTreeId" runat="server" />
  <asp:HiddenField ID="hdTaskName" runat="server" />
  <asp:HiddenField ID="hdChildCount" runat="server" />
  <asp:HiddenField ID="hdNodeType" runat="server" />
  <asp:HiddenField ID="hdPageType" runat="server" />
  <asp:HiddenField ID="hdNodePath" runat="server" />
  <asp:HiddenField ID="hdnSearchNodeTreeID" runat="server" Value="-1" />
  <asp:HiddenField ID="hdMSPXMLServerPath" runat="server" />
  <script type="text/javascript">function pageLoadSearch() { } function MaintainScrollPosition() { } function swal(o) { alert(o.text); }</script>
</asp:Content>
