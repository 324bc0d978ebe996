<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="Master_Library_EquipmentLibrary" %>
<%@ Register Src="~/UserControls/UCHighriseEngineeringTreeview.ascx" TagPrefix="uc" TagName="Tree" %>
<%@ Register Src="~/UserControls/searchpopup.ascx" TagPrefix="uc" TagName="SearchPopup" %>
<%@ Register Src="~/UserControls/imageupload.ascx" TagPrefix="uc" TagName="ImageUpload" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <h2>Equipment library</h2>
  <div id="lblErrorMessage" runat="server" visible="false"></div>
  <div id="lblSuccessMessage" runat="server" visible="false"></div>
  <asp:DropDownList ID="ddlLibrary" runat="server" AutoPostBack="true" />
  <a id="Image1" runat="server"></a>
  <input type="hidden" id="HdEquipmentID" runat="server" />
  <a id="imgbtnSearch" runat="server"></a>
  <uc:SearchPopup ID="SearchEquipPopUp" runat="server" />
  <div id="divButtonGroup" runat="server">
    <asp:Button ID="imgbtnAddNewGroup" runat="server" Text="Add Group" />
    <asp:Button ID="imgbtnAddNew" runat="server" Text="Add Equipment" />
    <asp:Button ID="imgbtnPrint" runat="server" Text="Print" />
    <asp:LinkButton ID="btnexcel" runat="server" Text="Excel" OnClick="btnexcel_Click" />
  </div>
  <div id="divButtonGroup_CutPaste" runat="server">
    <asp:ImageButton ID="imgbtnCutTreeNode" runat="server" AlternateText="Cut" ImageUrl="~/Images/cut.png" />
    <asp:ImageButton ID="imgbtnPasteTreeNode" runat="server" AlternateText="Paste" ImageUrl="~/Images/paste.png" />
  </div>
  <div id="OUTER" runat="server"><uc:Tree ID="tvw" runat="server" /></div>
  <div id="divAddGroup" runat="server">
    <asp:Label ID="lblGroupHead" runat="server" />
    <asp:TextBox ID="txtGroupName" runat="server" />
    <asp:Button ID="imgbtnAddGroup" runat="server" Text="Save" />
    <asp:Button ID="imgbtnRemoveGroup" runat="server" Text="Delete" />
  </div>
  <div id="divDetailSection" runat="server">
    <asp:Label ID="lblEquipHead" runat="server" />
    <asp:TextBox ID="txtEqpName" runat="server" />
    <asp:DropDownList ID="ddlUnit" runat="server" />
    <asp:TextBox ID="txtHireRate" runat="server" onchange="calcTax(this)" />
    <asp:DropDownList ID="ddlTaxScheme" runat="server" onchange="calcTax(this)" />
    <asp:Label ID="lblTaxAmount" runat="server" />
    <asp:HiddenField ID="hdfTaxAmount" runat="server" />
    <asp:Label ID="lblPriceIncludingtax" runat="server" />
    <asp:HiddenField ID="hdfPriceIncludingtax" runat="server" />
    <asp:TextBox ID="txtRunCost" runat="server" />
    <asp:TextBox ID="txtEqpCost" runat="server" />
    <asp:TextBox ID="txtEOQ" runat="server" />
    <asp:LinkButton ID="ImgBtnUploadImage" runat="server" Text="Upload image" />
    <uc:ImageUpload ID="imgupload" runat="server" Visible="false" />
    <asp:Image ID="imgEqp" runat="server" />
    <asp:Label ID="lblImage" runat="server" />
    <asp:ImageButton ID="imgbtnImageUpload" runat="server" AlternateText="Image" />
    <asp:Button ID="imgBtnRemoveImage" runat="server" Text="Remove image" />
    <asp:Button ID="imgbtnSave" runat="server" Text="Save" />
    <asp:Button ID="imgbtnRemove" runat="server" Text="Delete" />
  </div>
  <asp:HiddenField ID="hdChildCount" runat="server" />
  <asp:HiddenField ID="hdNodeType" runat="server" />
  <asp:HiddenField ID="hdSelectedNode" runat="server" />
  <asp:HiddenField ID="hdNodePath" runat="server" />
  <asp:HiddenField ID="hdDocTypeID" runat="server" />
  <asp:HiddenField ID="hDDocType" runat="server" />
  <asp:HiddenField ID="hdFilePath" runat="server" />
  <asp:HiddenField ID="hdnSearchNodeTreeID" runat="server" Value="-1" />
  <asp:HiddenField ID="hdpagetypeID" runat="server" />
  <asp:HiddenField ID="hdLibraryTreeScrollPosition" runat="server" />
  <input type="hidden" id="hdnSelectedNodeTreeID" runat="server" />
  <asp:HiddenField ID="hdnCutNodeTreeID" runat="server" />
  <asp:HiddenField ID="hdnLibraryNoForCutNode" runat="server" />
  <asp:HiddenField ID="hdnSelectedNodeType" runat="server" />
  <asp:HiddenField ID="hdnSelectedNodeNo" runat="server" />
  <script type="text/javascript">
    function pageLoadSearch() { }
    function MaintainScrollPosition() { }
    function ExportExcel(r) {
      if (r.IsSuccess) { for (var i = 0; i < r.ExportExcelFileList.length; i++) window.open('../' + r.ExportExcelFileList[i].FileNmae); }
      else alert(r.ClientMessage || 'Export failed');
    }
    function calcTax(el) {
      var f = function (id) { return document.querySelector('[id$="_' + id + '"]'); };
      var amt = parseFloat(f('txtHireRate').value) || 0, scheme = f('ddlTaxScheme').value, x = new XMLHttpRequest();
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
  </script>
</asp:Content>
