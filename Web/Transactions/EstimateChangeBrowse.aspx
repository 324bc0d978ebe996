<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="Transactions_EstimateChangeBrowse" %>
<%@ Register Src="~/UserControls/UCHighriseEngineeringTreeview_ContextMenu.ascx" TagPrefix="uc" TagName="TaskTree" %>
<%@ Register Src="~/UserControls/Pager.ascx" TagPrefix="uc" TagName="Pager" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <asp:UpdatePanel ID="UpPnlEstimateChange" runat="server">
    <ContentTemplate>
      <div id="lblMessage" runat="server" visible="false"></div>
      <div id="divSlider" runat="server">
        <input type="image" id="BtnPinLeftsideTree" runat="server" alt="Pin" />
        <input type="image" id="BtnUnPinLeftsideTree" runat="server" alt="Unpin" />
        <input type="image" id="imgWBS" runat="server" alt="WBS" />
      </div>
      <h2 id="h2EC" runat="server"><asp:Label ID="lblEC" runat="server" Text="Estimate change browse" /></h2>
      <asp:DropDownList ID="ddlProject" runat="server" AutoPostBack="true" />
      <a id="Image1" runat="server"></a>
      <div id="divHelp" runat="server"></div>
      <div id="divInnerLeftsideTree" runat="server">
        <uc:TaskTree ID="tvw" runat="server" />
      </div>
      <div id="divDetails" runat="server" visible="false">
        <div id="Sectionformfull" runat="server">
          <div id="divHeader" runat="server"><asp:Image ID="imgHideShow" runat="server" AlternateText="" /></div>
          <ajaxToolkit:Accordion ID="MyAccordion" runat="server">
            <Panes>
              <ajaxToolkit:AccordionPane ID="AccordionPane1" runat="server">
                <Header>Changes for <asp:Label ID="lblTaskDetails" runat="server" Text="All" /></Header>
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
                  <asp:DropDownList ID="ddlReason" runat="server" />
                  <asp:DropDownList ID="ddlType" runat="server" />
                  <asp:Button ID="imgbtnRefresh" runat="server" Text="Refresh" />
                  <asp:Button ID="imgbtnReset" runat="server" Text="Reset" />
                </Content>
              </ajaxToolkit:AccordionPane>
              <ajaxToolkit:AccordionPane ID="AccordionPane2" runat="server" Visible="false">
                <Header>Changes<asp:Label ID="lblSearchResult" runat="server" /></Header>
                <Content>
                  <uc:Pager ID="GridViewPager1" runat="server" />
                  <div id="divGrid" runat="server">
                    <asp:GridView ID="gvEstimateChangeBrowse" runat="server" AutoGenerateColumns="false">
                      <Columns>
                        <asp:BoundField DataField="Task" HeaderText="Task" />
                        <asp:BoundField DataField="Head" HeaderText="Head" />
                        <asp:TemplateField HeaderText="Date">
                          <ItemTemplate><asp:Label ID="lblDate" runat="server" Text='<%# Eval("Date", "{0:dd/MM/yyyy}") %>' /></ItemTemplate>
                        </asp:TemplateField>
                        <asp:BoundField DataField="Quantity" HeaderText="Quantity" DataFormatString="{0:0.####}" />
                        <asp:BoundField DataField="Cost" HeaderText="Cost" DataFormatString="{0:0.00}" />
                        <asp:BoundField DataField="EditReason" HeaderText="Reason" />
                        <asp:BoundField DataField="EditRemark" HeaderText="Remark" />
                        <asp:BoundField DataField="UserName" HeaderText="User" />
                        <asp:BoundField DataField="CompName" HeaderText="Computer" />
                      </Columns>
                    </asp:GridView>
                  </div>
                </Content>
              </ajaxToolkit:AccordionPane>
            </Panes>
          </ajaxToolkit:Accordion>
        </div>
      </div>
      <asp:HiddenField ID="hdLibraryTreeScrollPosition" runat="server" />
      <asp:HiddenField ID="hdnNodeValuePath" runat="server" />
      <asp:HiddenField ID="hdNodeSelected" runat="server" />
      <asp:HiddenField ID="hdnNodeType" runat="server" />
      <asp:HiddenField ID="HdIsPinned" runat="server" />
      <asp:HiddenField ID="HdSelectDropdownPinned" runat="server" />
      <asp:HiddenField ID="hdHelp" runat="server" />
    </ContentTemplate>
  </asp:UpdatePanel>
  <asp:UpdateProgress ID="UpdateProEstimateChange" runat="server" AssociatedUpdatePanelID="UpPnlEstimateChange">
    <ProgressTemplate>Please wait...</ProgressTemplate>
  </asp:UpdateProgress>
  <script type="text/javascript">
    function pageLoadSearch() { }
    function MaintainScrollPosition() { }
  </script>
</asp:Content>
