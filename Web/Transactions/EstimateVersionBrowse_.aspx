<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="Transactions_EstimateVersionBrowse_" %>
<%@ Register Src="~/UserControls/WBSTreePopUp.ascx" TagPrefix="uc" TagName="WBSTree" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <h2>Estimate version browse</h2>
  <div id="lblSuccessMessage" runat="server" visible="false"></div>
  <div id="lblErrMessage" runat="server" visible="false"></div>
  <asp:DropDownList ID="ddlProject" runat="server" AutoPostBack="true" />
  <a id="Image1" runat="server"></a>
  <div id="divDetails" runat="server" visible="false">
    <div id="Sectionformfull" runat="server">
      <ajaxToolkit:Accordion ID="MyAccordion" runat="server">
        <Panes>
          <ajaxToolkit:AccordionPane ID="AccordionPane1" runat="server">
            <Header>Versions for <asp:Label ID="lblName" runat="server" Text="All" /></Header>
            <Content>
              <asp:RadioButtonList ID="rdbtnSelect" runat="server" AutoPostBack="true" RepeatDirection="Horizontal">
                <asp:ListItem Value="0" Text="Task" Selected="True" />
                <asp:ListItem Value="1" Text="Material" />
                <asp:ListItem Value="2" Text="Labour" />
                <asp:ListItem Value="3" Text="Equipment" />
              </asp:RadioButtonList>
              <uc:WBSTree ID="WBSTaskTree" runat="server" />
              <uc:WBSTree ID="WBSMaterialTree" runat="server" />
              <uc:WBSTree ID="WBSLabourTree" runat="server" />
              <uc:WBSTree ID="WBSEquipmentTree" runat="server" />
              <ul>
                <li id="liLevel" runat="server">
                  <asp:DropDownList ID="ddlLevel" runat="server">
                    <asp:ListItem Value="1" Text="Level 1" />
                    <asp:ListItem Value="2" Text="Level 2" />
                    <asp:ListItem Value="3" Text="Level 3" />
                    <asp:ListItem Value="4" Text="Level 4" />
                    <asp:ListItem Value="5" Text="Level 5" />
                  </asp:DropDownList>
                </li>
                <li id="li1" runat="server">
                  <asp:Button ID="imgbtnRefresh" runat="server" Text="Refresh" />
                  <asp:Button ID="imgbtnReset" runat="server" Text="Reset" />
                </li>
              </ul>
            </Content>
          </ajaxToolkit:AccordionPane>
          <ajaxToolkit:AccordionPane ID="AccordionPane2" runat="server" Visible="false">
            <Header>Versions<asp:Label ID="lblSearchResult" runat="server" /></Header>
            <Content>
              <asp:Button ID="imgbtnPrint" runat="server" Text="Print" />
              <asp:DropDownList ID="DropDownList1" runat="server" />
              <div id="divGrid" runat="server" visible="false">
                <div id="divGrid1" runat="server">
                  <asp:GridView ID="gvEstimateVersionBrowse" runat="server" AutoGenerateColumns="false" />
                </div>
              </div>
            </Content>
          </ajaxToolkit:AccordionPane>
        </Panes>
      </ajaxToolkit:Accordion>
    </div>
  </div>
  <asp:HiddenField ID="hdTaskNo" runat="server" Value="0" />
  <asp:HiddenField ID="hdSelectedNode" runat="server" />
  <asp:HiddenField ID="hdTreeId" runat="server" />
  <asp:HiddenField ID="hdTaskName" runat="server" />
  <asp:HiddenField ID="hdChildCount" runat="server" />
  <asp:HiddenField ID="hdNodeType" runat="server" />
  <asp:HiddenField ID="hdPageType" runat="server" />
  <asp:HiddenField ID="hdNodePath" runat="server" />
  <asp:HiddenField ID="hdnSearchNodeTreeID" runat="server" Value="-1" />
  <asp:HiddenField ID="hdMSPXMLServerPath" runat="server" />
  <asp:HiddenField ID="hdMaterialList" runat="server" Value="50" />
  <asp:HiddenField ID="hdMatCatID" runat="server" />
  <asp:HiddenField ID="hdMaterialCatId" runat="server" />
  <asp:HiddenField ID="hdLabourList" runat="server" Value="40" />
  <asp:HiddenField ID="hdEquipmentList" runat="server" Value="60" />
  <asp:HiddenField ID="hdLibNo" runat="server" Value="0" />
  <asp:HiddenField ID="hdnSearchList" runat="server" />
  <asp:HiddenField ID="hdPOSearchType" runat="server" />
  <asp:HiddenField ID="hdTaskList" runat="server" Value="4" />
  <asp:HiddenField ID="HdIsPinned" runat="server" />
  <asp:HiddenField ID="HdSelectDropdownPinned" runat="server" />
  <asp:HiddenField ID="hdHelp" runat="server" />
  <asp:HiddenField ID="hdProjectWBS" runat="server" />
</asp:Content>
