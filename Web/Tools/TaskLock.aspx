<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="Tools_TaskLock" %>
<%@ Register Src="~/UserControls/UCHighriseEngineeringTreeview.ascx" TagPrefix="uc" TagName="Tree" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <h2>Task lock</h2>
  <div id="lblMessage" runat="server" visible="false"></div>
  <asp:DropDownList ID="ddlProject" runat="server" AutoPostBack="true" />
  <a id="Image1" runat="server"></a>
  <uc:Tree ID="tvw" runat="server" />
  <div id="divDetails" runat="server" visible="false">
    <asp:CheckBox ID="chkSelectAll" runat="server" Text="Select all" />
    <asp:CheckBoxList ID="chkTaskLock" runat="server">
      <asp:ListItem Value="0" Text="L0" />
      <asp:ListItem Value="1" Text="L1" />
      <asp:ListItem Value="2" Text="L2" />
      <asp:ListItem Value="3" Text="L3" />
      <asp:ListItem Value="4" Text="L4" />
      <asp:ListItem Value="5" Text="L5" />
      <asp:ListItem Value="6" Text="L6" />
    </asp:CheckBoxList>
    <asp:Button ID="imgbtnSave" runat="server" Text="Save" />
    <asp:Button ID="imgbtnLockAll" runat="server" Text="Lock all" />
    <asp:Button ID="imgbtnResetLockAll" runat="server" Text="Reset all" />
    <asp:Label ID="lblMsg" runat="server" />
  </div>
  <asp:HiddenField ID="hdnNodeValuePath" runat="server" />
  <asp:HiddenField ID="hdnSearchNodeTreeID" runat="server" Value="-1" />
  <asp:HiddenField ID="hdTaskNo" runat="server" />
  <asp:HiddenField ID="hdTreeId" runat="server" />
  <asp:HiddenField ID="hdCheckTreeId" runat="server" Value="2" />
  <asp:HiddenField ID="hdLibraryTreeScrollPosition" runat="server" />
</asp:Content>
