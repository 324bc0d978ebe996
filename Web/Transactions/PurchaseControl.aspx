<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="Transactions_PurchaseControl" %>
<%@ Register Src="~/UserControls/UCHighriseEngineeringTreeview.ascx" TagPrefix="uc" TagName="Tree" %>
<%@ Register Src="~/UserControls/searchpopup.ascx" TagPrefix="uc" TagName="SearchPopup" %>
<%@ Register Src="~/UserControls/Pager.ascx" TagPrefix="uc" TagName="Pager" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <h2>Purchase control</h2>
  <span id="lblMessage" runat="server" visible="false"></span>
  <asp:RadioButtonList ID="rbtnLibrary" runat="server" AutoPostBack="true" RepeatDirection="Horizontal">
    <asp:ListItem Value="0" Text="Material" Selected="True" />
    <asp:ListItem Value="1" Text="Labour" />
  </asp:RadioButtonList>
  <asp:DropDownList ID="ddlLibrary" runat="server" AutoPostBack="true" />
  <uc:SearchPopup ID="SearchPopUp" runat="server" />
  <a id="Image1" runat="server"></a>
  <uc:Tree ID="tvw" runat="server" />
  <asp:UpdatePanel ID="UpPnlProjRate" runat="server">
    <ContentTemplate>
      <div id="PurchaseDetails" runat="server" visible="false">
        <asp:Label ID="lblHead" runat="server" />
        <asp:Label ID="lblName" runat="server" />
        <asp:Label ID="lblMatLabName" runat="server" />
        <asp:Label ID="Label1" runat="server" Text="Projects" />
        <asp:DropDownList ID="ddlProject" runat="server" AutoPostBack="true" />
        <select id="ProjectCheckList" runat="server"></select>
        <asp:LinkButton ID="lnk_btnSelectprojects" runat="server" Text="Show" />
        <asp:Button ID="imgbtnSave" runat="server" Text="Save" />
        <div id="divGrid" runat="server">
          <uc:Pager ID="GridViewPager1" runat="server" />
          <asp:GridView ID="gvPurchaseControl" runat="server" AutoGenerateColumns="false" ShowFooter="true">
            <Columns>
              <asp:TemplateField>
                <ItemTemplate>
                  <asp:Label ID="lblProjId" runat="server" Text='<%# Eval("ProjNo") %>' />
                  <asp:Label ID="lblMaterialId" runat="server" Text='<%# Eval("Material_No") %>' />
                  <asp:Label ID="lblLabourId" runat="server" Text='<%# Eval("Labour_No") %>' />
                </ItemTemplate>
              </asp:TemplateField>
              <asp:BoundField DataField="ProjNM" HeaderText="Project" />
              <asp:BoundField DataField="Unit_Name" HeaderText="Unit" />
              <asp:BoundField DataField="Library_Rate" HeaderText="Library rate" />
              <asp:BoundField DataField="Name" />
              <asp:TemplateField HeaderText="Rate">
                <ItemTemplate><asp:TextBox ID="txtRate" runat="server" Text='<%# Eval("Rate") %>' onchange="calcTax(this)" /></ItemTemplate>
              </asp:TemplateField>
              <asp:TemplateField HeaderText="Tax scheme">
                <ItemTemplate>
                  <asp:DropDownList ID="ddlTaxScheme" runat="server" onchange="calcTax(this)" />
                  <asp:HiddenField ID="hdfTaxScheme" runat="server" Value='<%# Eval("Tax_Scheme_Id") %>' />
                </ItemTemplate>
              </asp:TemplateField>
              <asp:TemplateField HeaderText="Tax">
                <ItemTemplate>
                  <asp:Label ID="lblTaxAmount" runat="server" Text='<%# Eval("Tax_Amount") %>' />
                  <asp:HiddenField ID="hdfTaxAmount" runat="server" Value='<%# Eval("Tax_Amount") %>' />
                </ItemTemplate>
              </asp:TemplateField>
              <asp:TemplateField HeaderText="Price including tax">
                <ItemTemplate>
                  <asp:Label ID="lblPriceIncludingtax" runat="server" Text='<%# Eval("Price_Including_Tax") %>' />
                  <asp:HiddenField ID="hdfPriceIncludingtax" runat="server" Value='<%# Eval("Price_Including_Tax") %>' />
                </ItemTemplate>
              </asp:TemplateField>
            </Columns>
          </asp:GridView>
        </div>
      </div>
    </ContentTemplate>
  </asp:UpdatePanel>
  <asp:UpdateProgress ID="UpdateProProjRate" runat="server" AssociatedUpdatePanelID="UpPnlProjRate"><ProgressTemplate>...</ProgressTemplate></asp:UpdateProgress>
  <asp:HiddenField ID="hdnSearchNodeTreeID" runat="server" Value="-1" />
  <asp:HiddenField ID="hdLibraryTreeScrollPosition" runat="server" />
  <asp:HiddenField ID="hdNodePath" runat="server" />
  <asp:HiddenField ID="hdNodeSelected" runat="server" />
  <asp:HiddenField ID="hdGroup" runat="server" />
  <asp:HiddenField ID="hdTreeId" runat="server" />
  <script type="text/javascript">
    function pageLoadSearch() { }
    function MaintainScrollPosition() { }
    function calcTax(el) {
      var row = el.parentNode.parentNode, f = function (id) { return row.querySelector('[id*="_' + id + '"]'); };
      var amt = parseFloat(f('txtRate').value) || 0, scheme = f('ddlTaxScheme').value, x = new XMLHttpRequest();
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
