<%@ Control Language="VB" AutoEventWireup="false" Inherits="UserControls_FileAttachment" %>
<div id="div5" runat="server">
  <span id="lblErrorPopupMsg" runat="server"></span>
  <asp:TextBox ID="txtDocRemark" runat="server" />
  <asp:HiddenField ID="hdfServicePath" runat="server" />
  <asp:HiddenField ID="hdDev" runat="server" />
</div>
