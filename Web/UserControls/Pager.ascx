<%@ Control Language="VB" AutoEventWireup="false" Inherits="Pager" %>
<div id="divPager" runat="server">
  <asp:DropDownList ID="ddlPagerGridSize" runat="server" AutoPostBack="true">
    <asp:ListItem Value="10" Text="10" />
    <asp:ListItem Value="20" Text="20" />
    <asp:ListItem Value="40" Text="40" />
    <asp:ListItem Value="100" Text="100" />
  </asp:DropDownList>
  <asp:TextBox ID="txtPageNumber" runat="server" />
  <asp:Label ID="lblTotalPages" runat="server" />
  <asp:Button ID="BtnSerchPage" runat="server" Text="Go" />
  <asp:Button ID="btnFirst" runat="server" Text="First" OnClick="btnFirst_Click" />
  <asp:Button ID="btnPrev" runat="server" Text="Prev" OnClick="btnPrev_Click" />
  <asp:Repeater ID="rptPager" runat="server">
    <ItemTemplate>
      <asp:LinkButton ID="lnkPage" runat="server" Text='<%# Eval("Text") %>' CommandArgument='<%# Eval("Value") %>' Enabled='<%# Eval("Enabled") %>' />
    </ItemTemplate>
  </asp:Repeater>
  <asp:Button ID="btnNext" runat="server" Text="Next" OnClick="btnNext_Click" />
  <asp:Button ID="btnLast" runat="server" Text="Last" />
</div>
