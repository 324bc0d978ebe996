<%@ Page Language="VB" AutoEventWireup="false" Inherits="Login" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>Login</title>
  <script type="text/javascript">function MsgBox(type, msg) { alert(msg); }</script>
</head>
<body>
<form id="form1" runat="server">
  <asp:ScriptManager ID="ScriptManager1" runat="server" />
  <asp:HiddenField ID="hdAuthKey" runat="server" />
  <asp:HiddenField ID="hdIP" runat="server" />
  <asp:HiddenField ID="hdBrowser" runat="server" />
  <asp:HiddenField ID="hdOS" runat="server" />
  <asp:HiddenField ID="hdMachineName" runat="server" />
  <p>Organisation code <asp:TextBox ID="txtOrgCode" runat="server" /></p>
  <p>Module <asp:DropDownList ID="ddlModule" runat="server" /></p>
  <asp:Login ID="Login1" runat="server" DisplayRememberMe="false" />
  <asp:Label ID="Lblerror" runat="server" />
  <p><asp:LinkButton ID="lnkReset" runat="server" Text="Reset password" /></p>
  <asp:HyperLink ID="HiddenHL" runat="server" />
  <asp:Panel ID="pnlResetPassword" runat="server">
    <span id="lblErrorPopupMsg" runat="server" visible="false"></span>
    User name <asp:TextBox ID="txtUserName" runat="server" />
    <asp:Button ID="btnReset" runat="server" Text="Reset" />
    <asp:Button ID="btnCancel" runat="server" Text="Cancel" />
  </asp:Panel>
  <ajaxToolkit:ModalPopupExtender ID="ModalPopupResetPassword" runat="server" TargetControlID="HiddenHL" PopupControlID="pnlResetPassword" CancelControlID="btnCancel" />
  <asp:LinkButton ID="lnkFake" runat="server" />
  <asp:Panel ID="pnlAgreement" runat="server">
    <asp:CheckBox ID="chkAgree" runat="server" Text="I agree to the terms and conditions" />
    <asp:LinkButton ID="lnkContinue" runat="server" Text="Continue" />
    <asp:LinkButton ID="lnkClose" runat="server" Text="Close" />
  </asp:Panel>
  <ajaxToolkit:ModalPopupExtender ID="mdlAgreement" runat="server" TargetControlID="lnkFake" PopupControlID="pnlAgreement" CancelControlID="lnkClose" />
</form>
</body>
</html>
