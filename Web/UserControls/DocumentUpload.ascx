<%@ Control Language="VB" AutoEventWireup="false" Inherits="DocumentUpload" %>
<%@ Register Src="~/UserControls/Pager.ascx" TagPrefix="uc" TagName="Pager" %>
<script type="text/javascript">function ReturnDocuments(intMode, strLocation) { return true; }</script>
<span id="lblSuccessMessage" runat="server"></span>
<span id="lblErrorMessage" runat="server"></span>
<asp:Button ID="btnAttachDoc" runat="server" Text="Attach document" />
<div id="divUpload" runat="server" visible="false">
  <asp:FileUpload ID="FileUpload1" runat="server" />
  <asp:TextBox ID="txtRemark" runat="server" />
  <asp:Button ID="btn_upload" runat="server" Text="Upload" />
</div>
<asp:GridView ID="gvDocument" runat="server" AutoGenerateColumns="false">
  <Columns>
    <asp:BoundField DataField="Doc_Id" />
    <asp:BoundField DataField="Doc_Type" />
    <asp:BoundField DataField="Remark" />
    <asp:TemplateField HeaderText="File">
      <ItemTemplate>
        <asp:Label ID="lblLocation" runat="server" Text='<%# Eval("Location") %>' />
        <asp:Label ID="lblDoc_Id" runat="server" Text='<%# Eval("Doc_Id") %>' Visible="false" />
        <asp:Label ID="lblDocType" runat="server" Visible="false" />
      </ItemTemplate>
    </asp:TemplateField>
    <asp:BoundField DataField="Remark" HeaderText="Remark" />
    <asp:ButtonField ButtonType="Button" CommandName="Select" Text="Select" />
    <asp:TemplateField>
      <ItemTemplate>
        <asp:LinkButton ID="imgbtnDownload" runat="server" CommandName="DownLoad" Text="Download" />
        <asp:LinkButton ID="lnkDelete" runat="server" CommandName="Delete" Text="Remove" />
      </ItemTemplate>
    </asp:TemplateField>
  </Columns>
</asp:GridView>
<uc:Pager ID="GridViewPager" runat="server" />
<asp:HiddenField ID="hdIsFirstRecord" runat="server" />
<asp:HiddenField ID="hdFilePaths" runat="server" />
<asp:HiddenField ID="hdDocFilePath" runat="server" />
