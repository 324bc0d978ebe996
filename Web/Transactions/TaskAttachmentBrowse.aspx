<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="Transactions_TaskAttachmentBrowse" %>
<%@ Register Src="~/UserControls/UCHighriseEngineeringTreeview_ContextMenu.ascx" TagPrefix="uc" TagName="Tree" %>
<%@ Register Src="~/UserControls/Pager.ascx" TagPrefix="uc" TagName="Pager" %>
<%@ Register Src="~/UserControls/DocumentUpload.ascx" TagPrefix="uc" TagName="DocumentUpload" %>
<%@ Register Src="~/UserControls/MeasurementBook.ascx" TagPrefix="uc" TagName="MeasurementBook" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <h2>Task attachments</h2>
  <span id="lblMessage" runat="server"></span>
  <asp:DropDownList ID="ddlProject" runat="server" AutoPostBack="true" />
  <a id="Image1" runat="server"></a>
  <uc:Tree ID="tvw" runat="server" />
  <div id="divRightSide" runat="server">
    <asp:RadioButtonList ID="rblIdentificationList" runat="server">
      <asp:ListItem Value="0" Text="All tasks under the selection" Selected="True" />
      <asp:ListItem Value="1" Text="Selected task only" />
    </asp:RadioButtonList>
    <asp:Button ID="imgbtnAdd" runat="server" Text="Add attachment" />
    <asp:Button ID="imgbtnRefresh" runat="server" Text="Show attachments" />
    <ajaxToolkit:Accordion ID="MyAccordion" runat="server">
      <Panes>
        <ajaxToolkit:AccordionPane ID="AccordionPane1" runat="server">
          <Header><asp:Label ID="Label1" runat="server" Text="Selection" /></Header>
          <Content></Content>
        </ajaxToolkit:AccordionPane>
        <ajaxToolkit:AccordionPane ID="AccordionPane2" runat="server" Visible="false">
          <Header><asp:Label ID="Label2" runat="server" Text="Attachments" /></Header>
          <Content>
            <div id="divResult" runat="server">
              <div id="divGrid" runat="server">
                <asp:GridView ID="gvAllTask" runat="server" AutoGenerateColumns="false" ShowFooter="true">
                  <Columns>
                    <asp:BoundField DataField="TaskNm" HeaderText="Task" />
                    <asp:TemplateField HeaderText="File">
                      <ItemTemplate>
                        <asp:Label ID="lblFileName" runat="server" Text='<%# Eval("Location") %>' />
                        <asp:Label ID="lblDocId" runat="server" Text='<%# Eval("Doc_Id") %>' Visible="false" />
                      </ItemTemplate>
                    </asp:TemplateField>
                    <asp:BoundField DataField="Remark" HeaderText="Remark" />
                    <asp:TemplateField>
                      <ItemTemplate>
                        <asp:LinkButton ID="imgbtnDownload" runat="server" CommandName="Download" Text="Download" />
                        <asp:LinkButton ID="lnkRemove" runat="server" CommandName="Remove" Text="Remove" />
                      </ItemTemplate>
                    </asp:TemplateField>
                  </Columns>
                </asp:GridView>
              </div>
              <uc:Pager ID="GridViewPager1" runat="server" />
            </div>
          </Content>
        </ajaxToolkit:AccordionPane>
        <ajaxToolkit:AccordionPane ID="AccordionPane3" runat="server" Visible="false">
          <Header>Upload</Header>
          <Content>
            <div id="divUpload" runat="server">
              <asp:FileUpload ID="FileUpload1" runat="server" />
              <asp:TextBox ID="txtRemark" runat="server" />
              <asp:Button ID="btn_upload" runat="server" Text="Upload" />
            </div>
          </Content>
        </ajaxToolkit:AccordionPane>
      </Panes>
    </ajaxToolkit:Accordion>
    <uc:DocumentUpload ID="DocumentUpload1" runat="server" Visible="false" />
    <uc:MeasurementBook ID="MeasurementBook1" runat="server" Visible="false" />
  </div>
  <asp:HiddenField ID="hdIsFirstRecord" runat="server" />
  <asp:HiddenField ID="hdFilePaths" runat="server" />
  <asp:HiddenField ID="hdDocFilePath" runat="server" />
  <asp:HiddenField ID="hdLibraryTreeScrollPosition" runat="server" />
  <asp:HiddenField ID="hdnNodeValuePath" runat="server" />
  <asp:HiddenField ID="hdNodeSelected" runat="server" />
  <asp:HiddenField ID="hdnNodeType" runat="server" />
  <asp:HiddenField ID="HdIsPinned" runat="server" />
  <asp:HiddenField ID="HdSelectDropdownPinned" runat="server" />
  <asp:HiddenField ID="hdTreeId" runat="server" />
  <asp:HiddenField ID="hdHelp" runat="server" />
  <asp:HiddenField ID="hdfFileexist" runat="server" />
  <script type="text/javascript">
    function pageLoadSearch() { }
    function MaintainScrollPosition() { }
  </script>
</asp:Content>
