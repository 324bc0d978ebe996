<%@ Page Language="VB" AutoEventWireup="false" Inherits="UploadDoc" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>Upload document</title></head>
<body>
<form id="form1" runat="server">
  <asp:ScriptManager ID="ScriptManager1" runat="server" />
  <span id="lblSuccessMessage" runat="server"></span>
  <span id="lblErrorMessage" runat="server"></span>
  <asp:UpdatePanel ID="UpdatePanel1" runat="server">
    <Triggers><asp:PostBackTrigger ControlID="btn_upload" /></Triggers>
    <ContentTemplate>
      <asp:FileUpload ID="FileUpload1" runat="server" />
      <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="FileUpload1" ErrorMessage="Browse file to upload" />
      <asp:TextBox ID="txtRemark" runat="server" />
      <asp:Button ID="btn_upload" runat="server" Text="Upload" />
      <asp:GridView ID="gvDocument" runat="server" AutoGenerateColumns="false">
        <Columns>
          <asp:BoundField DataField="Doc_Id" />
          <asp:BoundField DataField="Doc_Type" />
          <asp:BoundField DataField="Remark" />
          <asp:TemplateField HeaderText="File">
            <ItemTemplate><asp:Label ID="lblFileName" runat="server" Text='<%# Eval("Location") %>' /></ItemTemplate>
          </asp:TemplateField>
          <asp:BoundField DataField="Remark" HeaderText="Remark" />
          <asp:ButtonField ButtonType="Button" CommandName="Delete" Text="Delete" />
          <asp:ButtonField CommandName="Select" Text="Select" />
        </Columns>
      </asp:GridView>
      <asp:HiddenField ID="hdFilePaths" runat="server" />
      <asp:HiddenField ID="HdDocType" runat="server" />
      <asp:HiddenField ID="HdDocReferenceID" runat="server" />
      <asp:HiddenField ID="hdDocTypeID" runat="server" />
      <asp:HiddenField ID="hdIsFirstRecord" runat="server" />
    </ContentTemplate>
  </asp:UpdatePanel>
  <asp:UpdateProgress ID="UpdtProgress" runat="server" AssociatedUpdatePanelID="UpdatePanel1"><ProgressTemplate>Please wait...</ProgressTemplate></asp:UpdateProgress>
</form>
</body>
</html>
