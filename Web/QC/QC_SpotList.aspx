<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="QC_SpotList" EnableEventValidation="false" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <h2>Spot list</h2>
  <div id="lblSuccessMessage" runat="server" style="display:none"></div>
  <div id="lblErrorMessage" runat="server" style="display:none"></div>
  <div id="midSection" runat="server">
    <table id="tblSpotList"></table>
  </div>
  <div id="rightSection" runat="server">
    <asp:DropDownList ID="ddlCategoryName" runat="server" />
    <table id="tblSpotItems"></table>
  </div>
  <div id="addEditSection" runat="server" style="display:none">
    <asp:TextBox ID="txtSpotListName" runat="server" />
    <asp:RequiredFieldValidator ID="rFQcItemName" runat="server" ControlToValidate="txtSpotListName" ErrorMessage="Please enter spot list name" ValidationGroup="Save" />
    <asp:TextBox ID="txtDesc" runat="server" TextMode="MultiLine" />
    <asp:Button ID="btnSave" runat="server" Text="Save" ValidationGroup="Save" />
  </div>
  <asp:HiddenField ID="hdInsertUpdate" runat="server" Value="0" />
  <asp:HiddenField ID="hdSpotListId" runat="server" Value="0" />
  <asp:HiddenField ID="hdSpotItemId" runat="server" Value="0" />
  <asp:HiddenField ID="hdPageNo" runat="server" Value="1" />
  <script type="text/javascript">
    function MsgBox(type, msg) { alert(msg); }
  </script>
</asp:Content>
