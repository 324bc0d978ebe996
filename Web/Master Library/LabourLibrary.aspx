<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="LabourLibrary" %>
<%@ Register Src="~/UserControls/UCHighriseEngineeringTreeview.ascx" TagPrefix="uc" TagName="Tree" %>
<%@ Register Src="~/UserControls/searchpopup.ascx" TagPrefix="uc" TagName="SearchPopup" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <h2>Labour library</h2>
  <div id="lblErrMessage" runat="server" visible="false"></div>
  <div id="lblSuccessMessage" runat="server" visible="false"></div>
  <asp:DropDownList ID="ddlLibrary" runat="server" AutoPostBack="true" />
  <a id="Image1" runat="server"></a>
  <input type="hidden" id="HdEquipmentID" runat="server" />
  <a id="imgbtnSearch" runat="server"></a>
  <uc:SearchPopup ID="SearchLabourPopUp" runat="server" />
  <div id="divButtonGroup" runat="server">
    <asp:Button ID="imgbtnAddGroup" runat="server" Text="Add Group" />
    <asp:Button ID="imgbtnAddLabour" runat="server" Text="Add Labour" />
    <asp:Button ID="imgbtnPrint" runat="server" Text="Print" />
    <asp:LinkButton ID="btnexcel" runat="server" Text="Excel" OnClick="btnexcel_Click" />
  </div>
  <div id="divButtonGroup_CutPaste" runat="server">
    <asp:ImageButton ID="imgbtnCutTreeNode" runat="server" AlternateText="Cut" ImageUrl="~/Images/cut.png" />
    <asp:ImageButton ID="imgbtnPasteTreeNode" runat="server" AlternateText="Paste" ImageUrl="~/Images/paste.png" />
  </div>
  <div id="divGroupButtons" runat="server"></div>
  <uc:Tree ID="tvw" runat="server" />
  <div id="divGroupDetailsAndButtons" runat="server" visible="false">
    <asp:Label ID="lblGroupHead" runat="server" />
    <asp:TextBox ID="txtGroupName" runat="server" />
    <asp:Button ID="imgbtnSaveGroup" runat="server" Text="Save" />
    <asp:Button ID="imgbtnRemoveGroup" runat="server" Text="Delete" />
  </div>
  <div id="divLabourDetailsAndButtons" runat="server" visible="false">
    <asp:Label ID="lblLabourHead" runat="server" />
    <asp:TextBox ID="txtLabourName" runat="server" />
    <asp:DropDownList ID="ddlUnit" runat="server" />
    <asp:TextBox ID="txtLabourRate" runat="server" onchange="calcTax(this)" />
    <asp:DropDownList ID="ddlTaxScheme" runat="server" onchange="calcTax(this)" />
    <asp:Label ID="lblTaxAmount" runat="server" />
    <asp:HiddenField ID="hdfTaxAmount" runat="server" />
    <asp:Label ID="lblPriceIncludingtax" runat="server" />
    <asp:HiddenField ID="hdfPriceIncludingtax" runat="server" />
    <asp:DropDownList ID="ddlEmploymentType" runat="server" />
    <asp:TextBox ID="txtEOQ" runat="server" />
    <asp:Label ID="lblCategory1" runat="server" Text="Category 1" />
    <asp:DropDownList ID="ddlCategory1" runat="server" />
    <asp:Label ID="lblCategory2" runat="server" Text="Category 2" />
    <asp:DropDownList ID="ddlCategory2" runat="server" />
    <asp:Label ID="lblCategory3" runat="server" Text="Category 3" />
    <asp:DropDownList ID="ddlCategory3" runat="server" />
    <asp:Button ID="imgbtnSaveLabour" runat="server" Text="Save" />
    <asp:Button ID="imgbtnRemoveLabour" runat="server" Text="Delete" />
  </div>
  <input type="hidden" id="hdnSearchNodeTreeID" runat="server" value="-1" />
  <input type="hidden" id="hdnSelectedNodeTreeID" runat="server" />
  <asp:HiddenField ID="hdnNodeValuePath" runat="server" />
  <asp:HiddenField ID="hdnSelectedNodeNo" runat="server" />
  <asp:HiddenField ID="hdnChildCount" runat="server" />
  <asp:HiddenField ID="hdnNodeTypeToBeAddedOrUpdated" runat="server" />
  <asp:HiddenField ID="hdnAddNewOrUpdateMode" runat="server" />
  <asp:HiddenField ID="hdnSearchPopupPageType" runat="server" />
  <asp:HiddenField ID="hdnCutNodeTreeID" runat="server" />
  <asp:HiddenField ID="hdnLibraryNoForCutNode" runat="server" />
  <asp:HiddenField ID="hdnSelectedNodeType" runat="server" />
  <asp:HiddenField ID="hdnTreeScrollPosition" runat="server" />
  <script type="text/javascript">
    function pageLoadSearch() { }
    function MaintainScrollPosition() { }
    function ExportExcel(r) {
      if (r.IsSuccess) { for (var i = 0; i < r.ExportExcelFileList.length; i++) window.open('../' + r.ExportExcelFileList[i].FileNmae); }
      else alert(r.ClientMessage || 'Export failed');
    }
    function calcTax(el) {
      var f = function (id) { return document.querySelector('[id$="_' + id + '"]'); };
      var amt = parseFloat(f('txtLabourRate').value) || 0, scheme = f('ddlTaxScheme').value, x = new XMLHttpRequest();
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
