<%@ Page Language="VB" AutoEventWireup="false" Inherits="Master_Library_ProjectSearch" %>
<%@ Register Src="~/UserControls/Pager.ascx" TagPrefix="uc" TagName="Pager" %>
<!DOCTYPE html>
<html>
<head><title>Project search</title></head>
<body>
  <form id="form1" runat="server">
    <asp:Label ID="lblHeader" runat="server" Text="Search project" />
    <asp:TextBox ID="txtSearch" runat="server" />
    <asp:ImageButton ID="imgSearch" runat="server" AlternateText="Search" ImageUrl="~/Images/search.png" />
    <asp:GridView ID="gvSearch" runat="server" AutoGenerateColumns="false">
      <Columns>
        <asp:TemplateField HeaderText="Project">
          <ItemTemplate>
            <asp:Button ID="btnGridName" runat="server" Text='<%# Eval("ProjNM") %>' CommandName='<%# Eval("ProjNM") %>' CommandArgument='<%# Eval("ProjNo") %>' OnClick="btnGridName_Click" />
          </ItemTemplate>
        </asp:TemplateField>
      </Columns>
    </asp:GridView>
    <uc:Pager ID="GridViewPager1" runat="server" />
    <asp:HiddenField ID="hdProjNo" runat="server" />
    <asp:HiddenField ID="hdTaskType" runat="server" />
    <asp:Label ID="lblMessage" runat="server" />
  </form>
</body>
</html>
