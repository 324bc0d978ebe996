<%@ Page Language="VB" AutoEventWireup="false" Inherits="UploadImage" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server"><title>Upload image</title></head>
<body>
<form id="form1" runat="server">
  <span id="lblSuccessMessage" runat="server"></span>
  <span id="lblErrorMessage" runat="server"></span>
  <asp:FileUpload ID="FileUpload1" runat="server" />
  <asp:Button ID="btn_upload" runat="server" Text="Upload" />
  <asp:HiddenField ID="FilePaths" runat="server" />
  <asp:HiddenField ID="HdDocType" runat="server" />
  <asp:HiddenField ID="HdDocReferenceID" runat="server" />
  <asp:HiddenField ID="hdDocTypeID" runat="server" />
  <asp:HiddenField ID="hdIsFirstRecord" runat="server" />
</form>
</body>
</html>
