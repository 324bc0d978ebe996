<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="Master_Library_TaskLibrary" %>
<%@ Register Src="~/UserControls/UCHighriseEngineeringTreeview.ascx" TagPrefix="uc" TagName="Tree" %>
<%@ Register Src="~/UserControls/searchpopup.ascx" TagPrefix="uc" TagName="SearchPopup" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <h2>Task library</h2>
  <%-- The task tree and Print post the whole page: the library tree the task tree shows, and Print's window, come through
       Page.ClientScript (Mono's TreeView registers its client data there), which a partial update does not carry. --%>
  <asp:UpdatePanel ID="UpdatePanel1" runat="server">
    <Triggers><asp:PostBackTrigger ControlID="tvw" /><asp:PostBackTrigger ControlID="imgbtnPrint" /></Triggers>
    <ContentTemplate>
      <span id="lblErrorMessage" runat="server"></span>
      <span id="lblSuccessMessage" runat="server"></span>
      <span id="lblSelectTaskError" runat="server"></span>
      <asp:DropDownList ID="ddlLibrary" runat="server" AutoPostBack="true" />
      <a id="Image1" runat="server" href="#">Help</a>
      <uc:SearchPopup ID="SearchTaskPopUp" runat="server" />
      <a id="imgbtnSearch" runat="server" href="#">Search</a>
      <div id="divButtonGroup" runat="server">
        <asp:Button ID="imgbtnAddNewGroup" runat="server" Text="New Group" />
        <asp:Button ID="imgbtnAddNew" runat="server" Text="New Task" />
      </div>
      <asp:Button ID="imgbtnPrint" runat="server" Text="Print" />
      <asp:LinkButton ID="btnexcel" runat="server" Text="Excel" OnClick="btnexcel_Click" />
      <div id="divButtonGroup_CutPaste" runat="server">
        <asp:ImageButton ID="imgbtnRebuildTreeId" runat="server" ImageUrl="~/Images/refresh.png" AlternateText="Rebuild tree" />
        <asp:ImageButton ID="imgbtnCopyTreeNode" runat="server" ImageUrl="~/Images/copy.png" AlternateText="Copy" />
        <asp:ImageButton ID="imgbtnCutTreeNode" runat="server" ImageUrl="~/Images/cut.png" AlternateText="Cut" />
        <asp:ImageButton ID="imgbtnPasteTreeNode" runat="server" ImageUrl="~/Images/paste.png" AlternateText="Paste" />
      </div>
      <div id="OUTER" runat="server">
        <uc:Tree ID="tvw" runat="server" />
      </div>
      <div id="divAddGroup" runat="server">
        <asp:Label ID="lblGroupHead" runat="server" Text="Add Group" />
        <asp:TextBox ID="txtGroupName" runat="server" />
        <asp:Button ID="imgbtnAddGroup" runat="server" Text="Save" />
        <asp:Button ID="imgbtnRemoveGroup" runat="server" Text="Remove" />
      </div>
      <div id="taskLibrarySection" runat="server">
        <asp:Label ID="lblLibName" runat="server" />
        <uc:SearchPopup ID="SearchMaterialPopUp" runat="server" />
        <uc:Tree ID="tvwTaskLibrary" runat="server" />
        <asp:Button ID="ImageAddQC" runat="server" Text="Add Quality Check" />
      </div>
      <div id="divTaskDetail" runat="server">
        <div id="divAddTask" runat="server">
          <asp:Label ID="lblTaskHead" runat="server" Text="Add Task" />
          <asp:TextBox ID="txtTaskName" runat="server" />
          <asp:DropDownList ID="ddlCategory1" runat="server" />
          <asp:Button ID="btnAddCat" runat="server" Text="+" />
          <asp:DropDownList ID="ddlCategory2" runat="server" />
          <asp:Button ID="btnAddCat2" runat="server" Text="+" />
          <asp:DropDownList ID="ddlUnit" runat="server" />
          <asp:Button ID="btnAddUnit" runat="server" Text="+" />
          <asp:TextBox ID="txtMinQty" runat="server" />
          <asp:TextBox ID="txtspecificationdetails" runat="server" TextMode="MultiLine" />
          <asp:Button ID="imgbtnAdd" runat="server" Text="Save" />
          <asp:Button ID="imgbtnRemove" runat="server" Text="Remove" />
        </div>
      </div>
      <div id="divAddNewCategory" runat="server" visible="false">
        <asp:Label ID="lblAddCategory" runat="server" />
        <asp:TextBox ID="txtCategory" runat="server" />
        <div id="divCatMsg" runat="server"></div>
        <div id="div2" runat="server">
          <asp:Button ID="btnaddcategory" runat="server" Text="Add" />
          <asp:Button ID="Button3" runat="server" Text="Close" />
        </div>
      </div>
      <div id="divAddNewUnit" runat="server" visible="false">
        <asp:Label ID="Label1" runat="server" Text="Add Unit" />
        <asp:TextBox ID="txtUnitName" runat="server" />
        <div id="divunitmsg" runat="server"></div>
        <div id="div4" runat="server">
          <asp:Button ID="btnaddNewUnit" runat="server" Text="Add" />
          <asp:Button ID="Button2" runat="server" Text="Close" />
        </div>
      </div>
      <div id="divExtraDetails" runat="server">
        <asp:Label ID="lblDummyName" runat="server" />
        <asp:TextBox ID="txtName" runat="server" />
        <asp:TextBox ID="txtQtyRed" runat="server" />
        <asp:TextBox ID="txtSpecification" runat="server" />
        <asp:Button ID="ImageAddTask" runat="server" Text="Add" />
        <div id="divExtrabuttons" runat="server">
          <asp:Button ID="imgbtnRemoveAll" runat="server" Text="Remove" />
          <asp:LinkButton ID="imgbtnSave" runat="server" Text="Save" />
        </div>
      </div>
      <asp:HiddenField ID="hdNodeSelected" runat="server" />
      <asp:HiddenField ID="hdNodePath" runat="server" />
      <asp:HiddenField ID="hdChildCount" runat="server" Value="0" />
      <asp:HiddenField ID="hdNodeType" runat="server" />
      <asp:HiddenField ID="hdSelectedDummyNo" runat="server" />
      <asp:HiddenField ID="hdTaskNo" runat="server" />
      <asp:HiddenField ID="hdnNodeTypeToBeAddedOrUpdated" runat="server" />
      <asp:HiddenField ID="hdnAddNewOrUpdateMode" runat="server" />
      <asp:HiddenField ID="hdTreeId" runat="server" />
      <asp:HiddenField ID="hdTaskLibrary" runat="server" />
      <asp:HiddenField ID="hdnTaskLibrarySearchNodeTreeID" runat="server" Value="-1" />
      <asp:HiddenField ID="hdnSelectedNodeNo" runat="server" />
      <asp:HiddenField ID="hdParentNo" runat="server" />
      <asp:HiddenField ID="hdLibraryTreeScrollPosition" runat="server" />
      <asp:HiddenField ID="hdTaskTreeScrollPosition" runat="server" />
      <asp:HiddenField ID="hdTaskId" runat="server" />
      <asp:HiddenField ID="hdnNodeValuePath" runat="server" />
      <asp:HiddenField ID="hdnChildCount" runat="server" />
      <asp:HiddenField ID="hdnNodeType" runat="server" />
      <asp:HiddenField ID="hdNodeValuePath" runat="server" />
      <asp:HiddenField ID="hdnSelectedNodeNo_1" runat="server" />
      <input type="hidden" id="hdnSelectedNodeTreeID" runat="server" />
      <asp:HiddenField ID="hdnCopyNodeTreeID" runat="server" />
      <asp:HiddenField ID="hdnCutNodeTreeID" runat="server" />
      <asp:HiddenField ID="hdnPasteNodeTreeID" runat="server" />
      <asp:HiddenField ID="hdnLibraryNoForCutNode" runat="server" />
      <asp:HiddenField ID="hdnLibraryNoForCopyNode" runat="server" />
      <asp:HiddenField ID="hdnSelectedNodeType" runat="server" />
      <asp:HiddenField ID="HiddenField1" runat="server" />
      <asp:HiddenField ID="hdnSearchNodeTreeID" runat="server" Value="-1" />
      <asp:HiddenField ID="hdnSearchNodeTreeIDMaterial" runat="server" Value="-1" />
      <asp:HiddenField ID="hdfCutCopyMode" runat="server" />
    </ContentTemplate>
  </asp:UpdatePanel>
  <script type="text/javascript">
    function pageLoadSearch() { }
    function pageLoadSearchInnerTree() { }
    function MaintainScrollPosition() { }
    function ExportExcel(r) {
      if (r.IsSuccess) { for (var i = 0; i < r.ExportExcelFileList.length; i++) window.open('../' + r.ExportExcelFileList[i].FileNmae); }
      else alert(r.ClientMessage || 'Export failed');
    }
  </script>
</asp:Content>
