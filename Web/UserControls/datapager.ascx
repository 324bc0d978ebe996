<%@ Control Language="VB" AutoEventWireup="false" Inherits="GridViewPager" %>
<asp:LinkButton ID="btnFirst" runat="server" Text="First" OnClick="btnFirst_Click" />
<asp:LinkButton ID="btnPrev" runat="server" Text="Prev" OnClick="btnPrev_Click" />
<asp:Repeater ID="rptPager" runat="server">
  <ItemTemplate>
    <asp:LinkButton ID="lnkPage" runat="server" Text='<%# Eval("Text") %>' CommandArgument='<%# Eval("Value") %>' Enabled='<%# Eval("Enabled") %>' />
  </ItemTemplate>
</asp:Repeater>
<asp:LinkButton ID="btnNext" runat="server" Text="Next" OnClick="btnNext_Click" />
<asp:LinkButton ID="btnLast" runat="server" Text="Last" OnClick="btnLast_Click" />
