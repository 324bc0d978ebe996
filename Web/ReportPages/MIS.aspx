<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="MIS" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <h2><asp:Label ID="lblTitle" runat="server" /></h2>
  <div id="lblMessage" runat="server" visible="false"></div>
  <asp:RadioButtonList ID="rblCategoryList" runat="server">
    <asp:ListItem Value="0" Text="Material" Selected="True" />
    <asp:ListItem Value="1" Text="Labour" />
  </asp:RadioButtonList>
  <asp:DropDownList ID="ddlProjectList" runat="server" />
  <asp:TextBox ID="txtFromDate" runat="server" />
  <a id="imgStartDate" runat="server">...</a>
  <ajaxToolkit:CalendarExtender ID="calStartDate" runat="server" TargetControlID="txtFromDate" PopupButtonID="imgStartDate" Format="dd/MM/yyyy" />
  <asp:RegularExpressionValidator ID="RegularExpressionValidator2" runat="server" ControlToValidate="txtFromDate" ValidationExpression="\d{1,2}/\d{1,2}/\d{4}.*" ErrorMessage="Invalid date" />
  <asp:RegularExpressionValidator ID="RegularExpressionValidator3" runat="server" ControlToValidate="txtFromDate" ValidationExpression="[^<>]*" ErrorMessage="Invalid date" />
  <asp:TextBox ID="txtToDate" runat="server" />
  <a id="imgFinishDate" runat="server">...</a>
  <ajaxToolkit:CalendarExtender ID="CalendarExtender2" runat="server" TargetControlID="txtToDate" PopupButtonID="imgFinishDate" Format="dd/MM/yyyy" />
  <asp:RegularExpressionValidator ID="RegularExpressionValidator5" runat="server" ControlToValidate="txtToDate" ValidationExpression="\d{1,2}/\d{1,2}/\d{4}.*" ErrorMessage="Invalid date" />
  <asp:RegularExpressionValidator ID="RegularExpressionValidator6" runat="server" ControlToValidate="txtToDate" ValidationExpression="[^<>]*" ErrorMessage="Invalid date" />
  <asp:Button ID="imgbtnPrint" runat="server" Text="View" />
  <asp:HiddenField ID="hdId" runat="server" Value="0" />
</asp:Content>
