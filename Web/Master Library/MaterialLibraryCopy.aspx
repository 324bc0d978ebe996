<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="Master_Library_MaterialLibraryCopy" %>
<%@ Register Src="~/UserControls/UCHighriseEngineeringTreeview.ascx" TagPrefix="uc" TagName="Tree" %>
<%@ Register Src="~/UserControls/searchpopup.ascx" TagPrefix="uc" TagName="SearchPopup" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <h2>Material library</h2>
  <span id="lblErrMessage" runat="server" visible="false"></span>
  <span id="lblSuccessMsg" runat="server" visible="false"></span>
  <asp:DropDownList ID="ddlLibrary" runat="server" AutoPostBack="true" />
  <a id="Image1" runat="server"></a>
  <uc:SearchPopup ID="SearchMaterialPopUp" runat="server" />
  <a id="imgbtnSearch" runat="server"></a>
  <div id="divButtonGroup" runat="server">
    <asp:Button ID="imgbtnAddNewGroup" runat="server" Text="Add Group" />
    <asp:Button ID="imgbtnAddNew" runat="server" Text="Add Material" />
    <asp:Button ID="imgbtnPrint" runat="server" Text="Print" />
    <asp:LinkButton ID="btnexcel" runat="server" Text="Excel" OnClick="btnexcel_Click" />
  </div>
  <div id="divButtonGroup_CutPaste" runat="server">
    <asp:ImageButton ID="imgbtnCutTreeNode" runat="server" AlternateText="Cut" ImageUrl="~/Images/cut.png" />
    <asp:ImageButton ID="imgbtnPasteTreeNode" runat="server" AlternateText="Paste" ImageUrl="~/Images/paste.png" />
  </div>
  <div id="OUTER" runat="server"><uc:Tree ID="tvw" runat="server" /></div>
  <div id="divAddGroup" runat="server" visible="false">
    <span id="lblGroupMessage" runat="server" visible="false"></span>
    <asp:Label ID="lblGroupHead" runat="server" />
    <asp:TextBox ID="txtGroupName" runat="server" />
    <asp:Button ID="imgbtnSaveGroup" runat="server" Text="Save" />
    <asp:Button ID="imgbtnDeleteGroup" runat="server" Text="Delete" />
  </div>
  <span id="lblMessage" runat="server" visible="false"></span>
  <div id="divDetailSection" runat="server" visible="false">
    <span id="lblErrorMessage" runat="server" visible="false"></span>
    <asp:Label ID="lblMaterialHead" runat="server" />
    <asp:TextBox ID="txtMaterialName" runat="server" />
    <asp:DropDownList ID="ddlUnit" runat="server" />
    <asp:TextBox ID="txtPricePerUnit" runat="server" onchange="calcTax(this)" />
    <asp:DropDownList ID="ddlTaxScheme" runat="server" onchange="calcTax(this)" />
    <asp:Label ID="lblTaxAmount" runat="server" />
    <asp:HiddenField ID="hdfTaxAmount" runat="server" />
    <asp:Label ID="lblPriceIncludingtax" runat="server" />
    <asp:HiddenField ID="hdfPriceIncludingtax" runat="server" />
    <asp:TextBox ID="txtStandardCredit" runat="server" />
    <asp:TextBox ID="txtTransportPerUnit" runat="server" />
    <asp:TextBox ID="txtEOQ" runat="server" />
    <asp:TextBox ID="txtMaterialLife" runat="server" />
    <asp:DropDownList ID="ddlMaterialCategory1" runat="server" />
    <asp:DropDownList ID="ddlMaterialCategory2" runat="server" />
    <asp:DropDownList ID="ddlMaterialCategory3" runat="server" />
    <asp:DropDownList ID="ddlMaterialCategory4" runat="server" />
    <asp:DropDownList ID="ddlMaterialCategory5" runat="server" />
    <asp:TextBox ID="txtQAProcedures" runat="server" />
    <asp:TextBox ID="txtReconciliationFrequcncy" runat="server" />
    <asp:TextBox ID="txtComptitiveBids" runat="server" />
    <asp:CheckBox ID="chkLotControl" runat="server" />
    <asp:CheckBox ID="chkInsReq" runat="server" />
    <asp:CheckBox ID="chkQACerti0" runat="server" />
    <asp:CheckBox ID="chkIsHz" runat="server" />
    <asp:ImageButton ID="imgbtnImageUpload" runat="server" AlternateText="Image" />
    <asp:FileUpload ID="FileUpload1" runat="server" />
    <asp:Button ID="btn_upload" runat="server" Text="Upload" />
    <asp:Button ID="btn_cancel" runat="server" Text="Cancel" />
    <asp:Button ID="imgBtnRemoveImage" runat="server" Text="Remove image" />
    <asp:Button ID="imgbtnSaveMaterial" runat="server" Text="Save" />
    <asp:Button ID="imgbtnDeleteMaterial" runat="server" Text="Delete" />
  </div>
  <asp:HiddenField ID="hdMaterialNo" runat="server" />
  <asp:HiddenField ID="hdChildCount" runat="server" />
  <asp:HiddenField ID="hdNodeType" runat="server" />
  <asp:HiddenField ID="hdNodePath" runat="server" />
  <asp:HiddenField ID="hdSelectedNode" runat="server" />
  <asp:HiddenField ID="hdDocTypeID" runat="server" />
  <asp:HiddenField ID="hDDocType" runat="server" />
  <asp:HiddenField ID="hdFilePath" runat="server" />
  <asp:HiddenField ID="hdnNodeTypeToBeAddedOrUpdated" runat="server" />
  <asp:HiddenField ID="hdnAddNewOrUpdateMode" runat="server" />
  <asp:HiddenField ID="hdnTreeviewId" runat="server" Value="0" />
  <asp:HiddenField ID="hdGroupMaterialNo" runat="server" />
  <asp:HiddenField ID="hdSearchPageType" runat="server" />
  <asp:HiddenField ID="hdnSearchNodeTreeID" runat="server" Value="-1" />
  <asp:HiddenField ID="hdLibraryTreeScrollPosition" runat="server" />
  <asp:HiddenField ID="FilePaths" runat="server" />
  <asp:HiddenField ID="hdIsFirstRecord" runat="server" />
  <input type="hidden" id="hdnSelectedNodeTreeID" runat="server" />
  <asp:HiddenField ID="hdnCutNodeTreeID" runat="server" />
  <asp:HiddenField ID="hdnLibraryNoForCutNode" runat="server" />
  <asp:HiddenField ID="hdnSelectedNodeType" runat="server" />
  <asp:HiddenField ID="hdnSelectedNodeNo" runat="server" />
  <script type="text/javascript">
    function pageLoadSearch() { }
    function MaintainScrollPosition() { }
    function swal(o) { alert(o.text); }
    function calcTax(el) {
      var f = function (id) { return document.querySelector('[id$="_' + id + '"]'); };
      var amt = parseFloat(f('txtPricePerUnit').value) || 0, scheme = f('ddlTaxScheme').value, x = new XMLHttpRequest();
      var show = function (tax) {
        f('lblTaxAmount').innerHTML = f('hdfTaxAmount').value = tax.toFixed(2);
        f('lblPriceIncludingtax').innerHTML = f('hdfPriceIncludingtax').value = (amt + tax).toFixed(2);
      };
      if (scheme == '0') return show(0);
      x.open('POST', '../TaxSchemeService.asmx/GetTaxSchemelist');
      x.setRequestHeader('Content-Type', 'application/json');
      x.onload = function () { show(JSON.parse(x.responseText).d); };
      x.send(JSON.stringify({ TaxSchemeId: scheme, Amt: amt }));
    }
    function ExportExcel(r) {
      if (r.IsSuccess) { for (var i = 0; i < r.ExportExcelFileList.length; i++) window.open('../' + r.ExportExcelFileList[i].FileNmae); }
      else alert(r.ClientMessage || 'Export failed');
    }
  </script>
</asp:Content>
