<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="Transactions_TaskStatus" %>
<%@ Register Src="~/UserControls/UCHighriseEngineeringTreeview.ascx" TagPrefix="uc" TagName="Tree" %>
<%@ Register Src="~/UserControls/Pager.ascx" TagPrefix="uc" TagName="Pager" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <h2>Task status</h2>
  <div id="lblSuccessMessage" runat="server" visible="false"></div>
  <div id="lblErrMessage" runat="server" visible="false"></div>
  <asp:DropDownList ID="ddlProject" runat="server" AutoPostBack="true" />
  <a id="Image1" runat="server"></a>
  <div id="divDetails" runat="server" visible="false">
    <asp:RadioButtonList ID="rdolstViewBy" runat="server" AutoPostBack="true" RepeatDirection="Horizontal">
      <asp:ListItem Value="0" Text="Tree view" Selected="True" />
      <asp:ListItem Value="1" Text="Start date" />
      <asp:ListItem Value="2" Text="Finish date" />
    </asp:RadioButtonList>
    <div id="divTaskStatusTreeview" runat="server">
      <uc:Tree ID="tvw" runat="server" />
    </div>
    <div id="divDateWiseTaskStatus" runat="server">
      <asp:GridView ID="gvDatewiseTaskStatus" runat="server" AutoGenerateColumns="false">
        <Columns>
          <asp:TemplateField>
            <ItemTemplate>
              <asp:CheckBox ID="chkSelectTask" runat="server" />
              <asp:Label ID="lblTaskNo" runat="server" Text='<%# Eval("Task_No") %>' />
            </ItemTemplate>
          </asp:TemplateField>
          <asp:TemplateField HeaderText="Task">
            <ItemTemplate>
              <asp:Button ID="btnGridTaskName" runat="server" OnClick="btnGridTaskName_Click" CommandArgument='<%# Eval("Task_No") %>' Text='<%# Eval("TaskNm") %>' />
            </ItemTemplate>
          </asp:TemplateField>
          <asp:BoundField DataField="Start_Date" HeaderText="Start" />
          <asp:BoundField DataField="Finish_Date" HeaderText="Finish" />
        </Columns>
      </asp:GridView>
      <uc:Pager ID="GridViewPager1" runat="server" />
    </div>
    <div id="divTaskStatus" runat="server">
      <asp:RadioButtonList ID="rdolstTaskStatus" runat="server" RepeatDirection="Horizontal" />
      <asp:TextBox ID="txtDate" runat="server" />
      <a id="imgDate" runat="server"></a>
      <ajaxToolkit:CalendarExtender ID="calDate" runat="server" TargetControlID="txtDate" Format="dd/MM/yyyy" />
      <asp:RegularExpressionValidator ID="RegularExpressionValidator2" runat="server" ControlToValidate="txtDate" ValidationExpression="\d{2}/\d{2}/\d{4}" ErrorMessage="dd/MM/yyyy" />
      <asp:RequiredFieldValidator ID="RequiredFieldValidator2" runat="server" ControlToValidate="txtDate" ErrorMessage="Enter the date" />
      <asp:Button ID="imgbtnSave" runat="server" Text="Save" />
    </div>
  </div>
  <input type="hidden" id="hdnSearchNodeTreeID" runat="server" value="-1" />
</asp:Content>
