<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="ReportPages_BuiltUpReports" %>
<%@ Register Src="~/UserControls/UCHighriseEngineeringTreeview.ascx" TagPrefix="uc" TagName="Tree" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <h2>Built-up area reports</h2>
  <div id="lblErrMessage" runat="server" visible="false"></div>
  <asp:DropDownList ID="ddlProjectList" runat="server" AutoPostBack="true" />
  <a id="Image1" runat="server"></a>
  <asp:ImageButton ID="btnHelp" runat="server" AlternateText="Help" />
  <div id="Div1" runat="server"><uc:Tree ID="tvw" runat="server" /></div>
  <div id="divDetails" runat="server">
    <asp:Label ID="lblReportCaption" runat="server" Text="Reports" />
    <asp:Label ID="lblTaskDetails" runat="server" Text="All" />
    <asp:RadioButtonList ID="rdolstReportList" runat="server" />
    <asp:TextBox ID="txtBuiltUpArea" runat="server" />
    <asp:Button ID="imgbtnPrint" runat="server" Text="View" />
  </div>
  <asp:HiddenField ID="hdTaskNo" runat="server" Value="0" />
  <asp:HiddenField ID="hdTaskName" runat="server" />
  <asp:HiddenField ID="hdTreeId" runat="server" />
  <asp:HiddenField ID="hdLibno" runat="server" />
  <asp:HiddenField ID="hdProjno" runat="server" />
  <asp:HiddenField ID="hdnNodeValuePath" runat="server" />
  <asp:HiddenField ID="hdnSearchNodeTreeID" runat="server" Value="-1" />
  <asp:HiddenField ID="hdHelp" runat="server" />
</asp:Content>
