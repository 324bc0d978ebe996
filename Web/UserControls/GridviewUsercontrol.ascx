<%@ Control Language="VB" Inherits="GridviewUsercontrol" %>
<asp:Table ID="tblGrid" runat="server" />
