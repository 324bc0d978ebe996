<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="Master_Library_MaterialBrands_Old" %>
<%@ Register Src="~/UserControls/UCHighriseEngineeringTreeview.ascx" TagPrefix="uc" TagName="Tree" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <div id="divPageContent" runat="server">
    <asp:Label ID="lblMessage" runat="server" />
    <asp:DropDownList ID="ddlLibrary" runat="server" AutoPostBack="true" />
    <uc:Tree ID="tvw" runat="server" />
    <asp:Label ID="Label5" runat="server" Text="Brands" />
    <asp:CheckBox ID="chkSelectAll" runat="server" />
    <asp:CheckBoxList ID="chkMaterialBrands" runat="server" />
    <asp:ImageButton ID="imgbtnSave" runat="server" AlternateText="Save" />
    <asp:HiddenField ID="hdTreeId" runat="server" />
    <asp:HiddenField ID="hdLibraryTreeScrollPosition" runat="server" />
  </div>
</asp:Content>
