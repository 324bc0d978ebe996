<%@ Control Language="VB" AutoEventWireup="false" Inherits="UserControls_SearchPopup" %>
<asp:Panel ID="pnlSearchPopup" runat="server">
  <asp:TextBox ID="txtSearch" runat="server" AutoPostBack="true" />
  <ajaxToolkit:AutoCompleteExtender ID="AutoCompleteExtenderSearchList" runat="server" TargetControlID="txtSearch" ServicePath="~/AutoCompleteService.asmx" MinimumPrefixLength="1" />
  <ajaxToolkit:TextBoxWatermarkExtender ID="wtProject" runat="server" TargetControlID="txtSearch" WatermarkText="Search" />
  <asp:ImageButton ID="imgSearch" runat="server" AlternateText="Search" />
  <asp:LinkButton ID="BtnClose" runat="server" Text="Close" />
  <span id="lblMessage" runat="server"></span>
  <div id="divSearch" runat="server" visible="false">
    <asp:GridView ID="gvSearch" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="10">
      <Columns>
        <asp:TemplateField>
          <ItemTemplate>
            <asp:Button ID="btnGridName" runat="server" OnClick="btnGridName_Click" CommandArgument='<%# Container.DataItem(0) %>' Text='<%# Container.DataItem(1) %>' />
          </ItemTemplate>
        </asp:TemplateField>
      </Columns>
    </asp:GridView>
  </div>
</asp:Panel>
<asp:HiddenField ID="hdSelectedText" runat="server" />
<asp:HiddenField ID="hdSelectedValue" runat="server" Value="0" />
<asp:HiddenField ID="hdSelectedItemValue1" runat="server" />
<asp:HiddenField ID="hdSelectedItemValue2" runat="server" />
<asp:HiddenField ID="hdProjNo" runat="server" />
<asp:HiddenField ID="hdTaskType" runat="server" />
