<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="Transactions_Password" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <div id="divPageContent" runat="server">
    <asp:Label ID="Label2" runat="server" Text="Change password" />
    <asp:Label ID="lblOldPassword" runat="server" Text="Old password" AssociatedControlID="txtOldPassword" />
    <asp:TextBox ID="txtOldPassword" runat="server" TextMode="Password" />
    <asp:RequiredFieldValidator ID="RequiredFieldValidator4" runat="server" ControlToValidate="txtOldPassword" ErrorMessage="*" />
    <asp:Label ID="lblNewPassword" runat="server" Text="New password" AssociatedControlID="txtNewPassword" />
    <asp:TextBox ID="txtNewPassword" runat="server" TextMode="Password" />
    <asp:RequiredFieldValidator ID="reqfieldNewPassword" runat="server" ControlToValidate="txtNewPassword" ErrorMessage="*" />
    <asp:Label ID="lblConfirmNewPassword" runat="server" Text="Confirm new password" AssociatedControlID="txtConfirmNewPassword" />
    <asp:TextBox ID="txtConfirmNewPassword" runat="server" TextMode="Password" />
    <asp:Label ID="lblErrorMessage" runat="server" />
    <asp:Label ID="lblSuccessMessage" runat="server" />
    <asp:ImageButton ID="imgBtnChangePassword" runat="server" AlternateText="Change" />
    <asp:ImageButton ID="imgBtnReset" runat="server" AlternateText="Reset" />
  </div>
</asp:Content>
