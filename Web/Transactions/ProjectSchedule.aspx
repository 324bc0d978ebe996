<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="Transactions_ProjectSchedule" %>
<%@ Register Src="~/UserControls/UCHighriseEngineeringTreeview.ascx" TagPrefix="uc" TagName="Tree" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <div id="divPageContent" runat="server">
    <h2>Project schedule</h2>
    <asp:DropDownList ID="ddlProject" runat="server" AutoPostBack="true" />
    <uc:Tree ID="tvw" runat="server" />
    <asp:HiddenField ID="hdnSearchNodeTreeID" runat="server" Value="-1" />
  </div>
</asp:Content>
