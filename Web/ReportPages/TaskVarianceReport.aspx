<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="ReportPages_TaskVarianceReport" EnableEventValidation="false" %>
<%-- Mono validates the missing value of a radio group none of whose buttons is checked. --%>
<%@ Register Src="~/UserControls/UCHighriseEngineeringTreeview.ascx" TagPrefix="uc" TagName="Tree" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <h2>Task variance report</h2>
  <div id="lblMessage" runat="server" visible="false"></div>
  <asp:DropDownList ID="ddlProjectList" runat="server" AutoPostBack="true" />
  <a id="Image1" runat="server"></a>
  <div id="Div3" runat="server"><uc:Tree ID="tvw" runat="server" /></div>
  <div id="divDetails" runat="server">
    <asp:Label ID="lblTaskDetails" runat="server" Text="All" />
    <asp:RadioButton ID="rbtnTaskVariance" runat="server" GroupName="Variance" AutoPostBack="true" Text="Task Category Variance" />
    <asp:RadioButton ID="rbtnTaskVarianceSummary" runat="server" GroupName="Variance" AutoPostBack="true" Text="Task Category Variance - Summary" />
    <asp:RadioButton ID="rbtnMatLabVariance" runat="server" GroupName="Variance" AutoPostBack="true" Text="Material / Labour Category Variance" />
    <div id="divDetail" runat="server" visible="false">
      <asp:Label ID="lblCategory" runat="server" Text="Category" Visible="false" />
      <asp:DropDownList ID="ddlCategory" runat="server" Visible="false" />
    </div>
    <asp:Button ID="imgbtnPrint" runat="server" Text="View" />
  </div>
  <asp:HiddenField ID="hdSelectedItem" runat="server" />
  <asp:HiddenField ID="hdTaskNo" runat="server" Value="0" />
  <asp:HiddenField ID="hdTreeId" runat="server" />
  <asp:HiddenField ID="hdLibno" runat="server" />
  <asp:HiddenField ID="hdProjno" runat="server" />
  <asp:HiddenField ID="hdnNodeValuePath" runat="server" />
  <asp:HiddenField ID="hdnSearchNodeTreeID" runat="server" Value="-1" />
</asp:Content>
