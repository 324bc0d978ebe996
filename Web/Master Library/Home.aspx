<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="Master_Library_Home" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <h1>Engineering</h1>
  <asp:Label ID="lblMessage" runat="server" />
  <ul id="ulModuleMenu"></ul>
  <script type="text/javascript">
    PageMethods.LoadModuleWiseMenu(function (json) {
      var rows = json ? JSON.parse(json) : [], html = '';
      for (var i = 0; i < rows.length; i++)
        html += rows[i].Navigation_URL ? '<li><a href="' + rows[i].Navigation_URL.replace('~/', '<%= ResolveUrl("~/") %>') + '">' + rows[i].Menu_Caption + '</a></li>'
                                       : '<li><b>' + rows[i].Menu_Caption + '</b></li>';
      document.getElementById('ulModuleMenu').innerHTML = html;
    });
  </script>
</asp:Content>
