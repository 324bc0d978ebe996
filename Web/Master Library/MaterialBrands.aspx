<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="Master_Library_MaterialBrands" %>
<%@ Register Src="~/UserControls/UCHighriseEngineeringTreeview.ascx" TagPrefix="uc" TagName="Tree" %>
<%@ Register Src="~/UserControls/searchpopup.ascx" TagPrefix="uc" TagName="SearchPopup" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <h2>Material brands</h2>
  <asp:DropDownList ID="ddlLibrary" runat="server" AutoPostBack="true" />
  <uc:SearchPopup ID="SearchMaterialPopUp" runat="server" />
  <a id="imgbtnSearch" runat="server"></a>
  <uc:Tree ID="tvw" runat="server" />
  <asp:UpdatePanel ID="UpPnlMaterialBrand" runat="server">
    <ContentTemplate>
      <span id="lblMessage" runat="server" visible="false"></span>
      <asp:Label ID="lblMaterialDetails" runat="server" />
      <asp:TextBox ID="txtSearchName" runat="server" />
      <asp:ImageButton ID="btnSearch" runat="server" AlternateText="Search" />
      <ajaxToolkit:TextBoxWatermarkExtender ID="wtProject" runat="server" TargetControlID="txtSearchName" WatermarkText="Brand name" />
      <asp:DropDownList ID="DropDownList1" runat="server" AutoPostBack="true">
        <asp:ListItem Value="0" Text="All" />
        <asp:ListItem Value="1" Text="Linked" />
        <asp:ListItem Value="2" Text="Not linked" />
      </asp:DropDownList>
      <asp:Button ID="imgbtnAdd" runat="server" Text="Add" />
      <asp:Button ID="imgbtnAddNew" runat="server" Text="New brand" />
      <asp:GridView ID="gvMaterialBrand" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="20" ShowHeaderWhenEmpty="true">
        <Columns>
          <asp:TemplateField>
            <HeaderTemplate><asp:CheckBox ID="chkBrandSelectAll" runat="server" /></HeaderTemplate>
            <ItemTemplate>
              <asp:CheckBox ID="chkBrand" runat="server" />
              <asp:Label ID="lblId" runat="server" Text='<%# Eval("Brand_Id") %>' />
              <asp:Label ID="lblBrandname" runat="server" Text='<%# Eval("Brand") %>' />
              <asp:HiddenField ID="hdfMaterialNo" runat="server" Value='<%# Eval("Material_No") %>' />
            </ItemTemplate>
          </asp:TemplateField>
        </Columns>
      </asp:GridView>
      <asp:Button ID="Button1" runat="server" Text="Save brand" OnClientClick="return SaveBrand();" />
      <asp:TextBox ID="TextBox1" runat="server" />
      <asp:CheckBox ID="chkSelectAll" runat="server" />
      <asp:CheckBoxList ID="chkSelectedBrand" runat="server" />
      <asp:GridView ID="gvSelectedBrand" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="20">
        <Columns>
          <asp:TemplateField>
            <ItemTemplate>
              <asp:Label ID="lblId1" runat="server" Text='<%# Eval("Brand") %>' />
              <asp:Label ID="lblBrandname1" runat="server" Text='<%# Eval("BrandName") %>' />
              <asp:LinkButton ID="lnkRemove" runat="server" CommandName="Remove" Text="Remove" />
            </ItemTemplate>
          </asp:TemplateField>
        </Columns>
      </asp:GridView>
      <asp:Button ID="imgbtnSave" runat="server" Text="Save" />
    </ContentTemplate>
  </asp:UpdatePanel>
  <asp:UpdateProgress ID="UpdateProgressMaterialBrand" runat="server" AssociatedUpdatePanelID="UpPnlMaterialBrand"><ProgressTemplate>...</ProgressTemplate></asp:UpdateProgress>
  <asp:HiddenField ID="hdTreeId" runat="server" />
  <asp:HiddenField ID="hdLibraryTreeScrollPosition" runat="server" />
  <asp:HiddenField ID="hdnNodeValuePath" runat="server" />
  <asp:HiddenField ID="hdnSearchNodeTreeID" runat="server" Value="-1" />
  <script type="text/javascript">
    function pageLoadSearch() { }
    function MaintainScrollPosition() { }
    function swal(o) { alert(o.text); }
    function Selectchildcheckboxes(headerId) { }
    function SaveBrand() {
      var x = new XMLHttpRequest();
      x.open('POST', 'MaterialBrands.aspx/SaveBrand', false);
      x.setRequestHeader('Content-Type', 'application/json; charset=utf-8');
      x.send(JSON.stringify({ Id: 0, Brand: document.getElementById('ctl00_contentMain_TextBox1').value }));
      alert(JSON.parse(x.responseText).d);
      return false;
    }
  </script>
</asp:Content>
