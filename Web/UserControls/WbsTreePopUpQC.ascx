<%@ Control Language="VB" AutoEventWireup="false" Inherits="UserControls_WbsTreePopUpQC" %>
<%@ Register Src="~/UserControls/UCHighriseEngineeringTreeview.ascx" TagPrefix="uc" TagName="Tree" %>
<asp:HyperLink ID="HiddenModalSearchPopupLink1" runat="server" />
<ajaxToolkit:ModalPopupExtender ID="ModalSearchPopup2" runat="server" TargetControlID="HiddenModalSearchPopupLink1" PopupControlID="Panel2" CancelControlID="LinkButton1" />
<asp:Panel ID="Panel2" runat="server">
  <asp:ImageButton ID="btnHelp" runat="server" AlternateText="Help" />
  <asp:Button ID="LinkButton1" runat="server" Text="X" />
  <span id="lblErrorMsg" runat="server" visible="false"></span>
  <uc:Tree ID="tvTasks" runat="server" />
  <asp:Label ID="lblMessage" runat="server" />
  <asp:Button ID="btnSelect" runat="server" Text="Select" />
  <asp:Button ID="btnClose" runat="server" Text="Close" />
  <asp:HiddenField ID="hdTreeId" runat="server" />
  <asp:HiddenField ID="hdTaskNo" runat="server" />
  <asp:HiddenField ID="hdNodeType" runat="server" />
  <asp:HiddenField ID="hdSelectedNode" runat="server" />
  <asp:HiddenField ID="hdHelp" runat="server" />
</asp:Panel>
