<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="Master_Library_QualityCheckLibrary" %>
<%@ Register Src="~/UserControls/UCHighriseEngineeringTreeview.ascx" TagPrefix="uc" TagName="Tree" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <h2>Quality check library</h2>
  <span id="lblMessage" runat="server"></span>
  <div id="divButtonGroup" runat="server">
    <asp:Button ID="imgbtnNewGroup" runat="server" Text="New Group" />
    <asp:Button ID="imgbtnNewQC" runat="server" Text="New Quality Check" />
  </div>
  <uc:Tree ID="tvw" runat="server" />
  <div id="divAddGroup" runat="server">
    <asp:Label ID="lblGroupHead" runat="server" Text="Add Group" />
    <asp:TextBox ID="txtGroupName" runat="server" />
    <asp:Button ID="imgbtnSaveGroup" runat="server" Text="Save" />
    <asp:Button ID="imgbtnRemoveGroup" runat="server" Text="Remove" />
  </div>
  <div id="divDetailSection" runat="server">
    <asp:Label ID="lblQualityHead" runat="server" Text="Add Quality Check" />
    <asp:TextBox ID="txtName" runat="server" />
    <asp:TextBox ID="txtDocument" runat="server" />
    <asp:TextBox ID="txtDescription" runat="server" TextMode="MultiLine" />
    <asp:Button ID="imgbtnSaveQC" runat="server" Text="Save" />
    <asp:Button ID="imgbtnRemoveQC" runat="server" Text="Remove" />
  </div>
  <asp:HiddenField ID="hdLibraryTreeScrollPosition" runat="server" />
  <asp:HiddenField ID="hdnNodeValuePath" runat="server" />
  <asp:HiddenField ID="hdnNodeType" runat="server" />
  <asp:HiddenField ID="hdnSelectedNodeNo" runat="server" />
  <asp:HiddenField ID="hdnQCId" runat="server" Value="0" />
  <asp:HiddenField ID="hdnChildCount" runat="server" Value="0" />
  <asp:HiddenField ID="hdnSearchNodeTreeID" runat="server" Value="-1" />
  <script type="text/javascript">
    function pageLoadSearch() { }
    function MaintainScrollPosition() { }
  </script>
</asp:Content>
