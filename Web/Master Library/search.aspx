<%@ Page Language="VB" AutoEventWireup="false" Inherits="Master_Library_Search" %>
<%@ Register Src="~/UserControls/Pager.ascx" TagPrefix="uc" TagName="Pager" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>Search</title></head>
<body>
<form id="form1" runat="server">
  <span id="lblMessage" runat="server"></span>
  <asp:TextBox ID="txtSearch" runat="server" />
  <asp:ImageButton ID="imgSearch" runat="server" AlternateText="Search" />
  <asp:GridView ID="gvSearch" runat="server" AutoGenerateColumns="false">
    <Columns>
      <asp:TemplateField>
        <ItemTemplate>
          <asp:Button ID="btnGridName" runat="server" OnClick="btnGridName_Click" CommandArgument='<%# Container.DataItem(0) %>' Text='<%# Container.DataItem(1) %>' />
        </ItemTemplate>
      </asp:TemplateField>
    </Columns>
  </asp:GridView>
  <uc:Pager ID="GridViewPager1" runat="server" />
  <asp:HiddenField ID="hdProjNo" runat="server" />
  <asp:HiddenField ID="hdTaskType" runat="server" />
</form>
</body>
</html>
