<%@ Control Language="VB" AutoEventWireup="false" Inherits="UserControls_ImageUpload" %>
<div id="divimageUpload" runat="server">
  <span id="lblSuccessMessage" runat="server"></span>
  <span id="lblErrorMessage" runat="server"></span>
  <asp:FileUpload ID="FileUpload1" runat="server" />
  <asp:CustomValidator ID="CustomValidator1" runat="server" ControlToValidate="FileUpload1" />
  <asp:Button ID="btn_upload" runat="server" Text="Upload" />
  <asp:LinkButton ID="btnOk2" runat="server" Text="OK" />
  <asp:HiddenField ID="FilePaths" runat="server" />
  <asp:HiddenField ID="hdIsFirstRecord" runat="server" />
</div>
