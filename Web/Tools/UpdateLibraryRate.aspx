<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="Tools_UpdateLibraryRate" %>
<%@ Register Src="~/UserControls/UCHighriseEngineeringTreeview.ascx" TagPrefix="uc" TagName="Tree" %>
<%@ Register Src="~/UserControls/searchpopup.ascx" TagPrefix="uc" TagName="SearchPopup" %>
<%@ Register Src="~/UserControls/Pager.ascx" TagPrefix="uc" TagName="Pager" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <asp:UpdatePanel ID="UpPnlUpdateLibraryRate" runat="server">
    <ContentTemplate>
      <h2>Update library rate</h2>
      <div id="lblMessage" runat="server" visible="false"></div>
      <asp:RadioButtonList ID="rbtnLibrary" runat="server" AutoPostBack="true" RepeatDirection="Horizontal">
        <asp:ListItem Value="0" Text="Material" Selected="True" />
        <asp:ListItem Value="1" Text="Labour" />
      </asp:RadioButtonList>
      <asp:DropDownList ID="ddlLibrary" runat="server" AutoPostBack="true" />
      <a id="Image1" runat="server"></a>
      <uc:SearchPopup ID="SearchMaterialPopUp" runat="server" />
      <uc:SearchPopup ID="SearchLabourPopUp" runat="server" />
      <uc:Tree ID="tvw" runat="server" />
      <ajaxToolkit:Accordion ID="MyAccordion" runat="server">
        <Panes>
          <ajaxToolkit:AccordionPane ID="AccordionPane1" runat="server">
            <Header>Rates for <asp:Label ID="lblTaskDetails" runat="server" Text="All" /></Header>
            <Content>
              <asp:TextBox ID="txtFromRate" runat="server" />
              <a id="imgFromDate" runat="server"></a>
              <ajaxToolkit:CalendarExtender ID="calStartDate" runat="server" TargetControlID="txtFromRate" Format="dd/MM/yyyy" />
              <asp:RegularExpressionValidator ID="RegularExpressionValidator2" runat="server" ControlToValidate="txtFromRate" ValidationExpression="\d{2}/\d{2}/\d{4}" ErrorMessage="dd/MM/yyyy" />
              <asp:RegularExpressionValidator ID="RegularExpressionValidator3" runat="server" ControlToValidate="txtFromRate" ValidationExpression=".{10}" ErrorMessage="dd/MM/yyyy" />
              <asp:TextBox ID="txtToDate" runat="server" />
              <a id="imgToDate" runat="server"></a>
              <ajaxToolkit:CalendarExtender ID="calToDate" runat="server" TargetControlID="txtToDate" Format="dd/MM/yyyy" />
              <asp:RegularExpressionValidator ID="RegularExpressionValidator1" runat="server" ControlToValidate="txtToDate" ValidationExpression="\d{2}/\d{2}/\d{4}" ErrorMessage="dd/MM/yyyy" />
              <asp:RegularExpressionValidator ID="RegularExpressionValidator6" runat="server" ControlToValidate="txtToDate" ValidationExpression=".{10}" ErrorMessage="dd/MM/yyyy" />
              <asp:DropDownList ID="ddlRateList" runat="server" />
              <asp:DropDownList ID="ddlUpdateRate" runat="server" AutoPostBack="true" />
              <asp:Button ID="imgbtnRefresh" runat="server" Text="Refresh" />
              <asp:Button ID="imgbtnReset" runat="server" Text="Reset" />
            </Content>
          </ajaxToolkit:AccordionPane>
          <ajaxToolkit:AccordionPane ID="AccordionPane2" runat="server">
            <Header>Result<asp:Label ID="lblSearchResult" runat="server" /></Header>
            <Content>
              <div id="divResult" runat="server">
                <asp:Button ID="imgbtnUpdate" runat="server" Text="Update" Visible="false" />
                <asp:Button ID="imgbtnPrint" runat="server" Text="Print" Visible="false" />
                <uc:Pager ID="GridViewPager1" runat="server" />
                <div id="divGrid" runat="server">
                  <asp:GridView ID="gvLibraryRates" runat="server" AutoGenerateColumns="false">
                    <Columns>
                      <asp:TemplateField HeaderText="Name">
                        <ItemTemplate>
                          <asp:Label ID="lblMaterialId" runat="server" Text='<%# Eval("Material_No") %>' Visible="false" />
                          <asp:Label ID="lblLabourId" runat="server" Text='<%# Eval("Labour_No") %>' Visible="false" />
                          <asp:Label ID="lblName" runat="server" Text='<%# Eval("MaterialLabourName") %>' />
                        </ItemTemplate>
                      </asp:TemplateField>
                      <asp:TemplateField HeaderText="Latest"><ItemTemplate><asp:Label ID="lblLatestRate" runat="server" Text='<%# Eval("LatestRate") %>' /></ItemTemplate></asp:TemplateField>
                      <asp:TemplateField HeaderText="Lowest"><ItemTemplate><asp:Label ID="lblLowestRate" runat="server" Text='<%# Eval("LowestRate") %>' /></ItemTemplate></asp:TemplateField>
                      <asp:TemplateField HeaderText="Highest"><ItemTemplate><asp:Label ID="lblHighestRate" runat="server" Text='<%# Eval("HighestRate") %>' /></ItemTemplate></asp:TemplateField>
                      <asp:TemplateField HeaderText="Library rate"><ItemTemplate><asp:Label ID="lblLibraryRate" runat="server" Text='<%# Eval("LibraryRate") %>' /></ItemTemplate></asp:TemplateField>
                      <asp:TemplateField HeaderText="New rate"><ItemTemplate><asp:TextBox ID="txtSelectedRate" runat="server" Text='<%# Eval("SelectedRate") %>' /></ItemTemplate></asp:TemplateField>
                    </Columns>
                  </asp:GridView>
                </div>
              </div>
            </Content>
          </ajaxToolkit:AccordionPane>
        </Panes>
      </ajaxToolkit:Accordion>
      <asp:HiddenField ID="hdLibraryTreeScrollPosition" runat="server" />
      <asp:HiddenField ID="hdNodePath" runat="server" />
      <asp:HiddenField ID="hdNodeSelected" runat="server" />
      <asp:HiddenField ID="hdSearchPageType" runat="server" />
      <asp:HiddenField ID="hdnSearchNodeTreeID" runat="server" Value="-1" />
      <asp:HiddenField ID="hdnDummySearchNodeTreeID" runat="server" Value="-1" />
      <asp:HiddenField ID="MatLabName" runat="server" />
    </ContentTemplate>
  </asp:UpdatePanel>
  <asp:UpdateProgress ID="UpdateProUpdateLibraryRate" runat="server" AssociatedUpdatePanelID="UpPnlUpdateLibraryRate">
    <ProgressTemplate>Please wait...</ProgressTemplate>
  </asp:UpdateProgress>
  <script type="text/javascript">
    function pageLoadSearch() { }
    function MaintainScrollPosition() { }
    function swal(o) { alert(o.text); }
  </script>
</asp:Content>
