<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="Master_Library_UnitLibrary" %>
<%@ Register Src="~/UserControls/datapager.ascx" TagPrefix="uc" TagName="datapager" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <div id="divPageContent" runat="server">
    <h2>Unit library</h2>
    <asp:Label ID="lblMessage" runat="server" />
    <input type="hidden" id="hdMode" runat="server" />
    <asp:GridView ID="gvUnitLibrary" runat="server" AutoGenerateColumns="false" ShowFooter="true">
      <Columns>
        <asp:TemplateField HeaderText="No">
          <ItemTemplate><asp:Label ID="lblId" runat="server" Text='<%# Eval("Unit_No") %>' /></ItemTemplate>
          <EditItemTemplate><asp:Label ID="lblId" runat="server" Text='<%# Eval("Unit_No") %>' /></EditItemTemplate>
        </asp:TemplateField>
        <asp:TemplateField HeaderText="Unit">
          <ItemTemplate><asp:Label ID="lblName" runat="server" Text='<%# Eval("Unit_Name") %>' /></ItemTemplate>
          <EditItemTemplate><asp:TextBox ID="txtName" runat="server" Text='<%# Eval("Unit_Name") %>' /></EditItemTemplate>
          <FooterTemplate><asp:TextBox ID="txtNewName" runat="server" /></FooterTemplate>
        </asp:TemplateField>
        <asp:TemplateField>
          <ItemTemplate>
            <asp:LinkButton ID="lnkEdit" runat="server" CommandName="Edit" Text="Edit" />
            <asp:ImageButton ID="ibDelete" runat="server" CommandName="Delete" ImageUrl="~/Images/delete.png" AlternateText="Delete" />
          </ItemTemplate>
          <EditItemTemplate>
            <asp:LinkButton ID="lnkUpdate" runat="server" CommandName="Update" Text="Update" />
            <asp:LinkButton ID="lnkCancel" runat="server" CommandName="Cancel" Text="Cancel" />
          </EditItemTemplate>
          <FooterTemplate><asp:LinkButton ID="lnkSave" runat="server" CommandName="Save" Text="Save" /></FooterTemplate>
        </asp:TemplateField>
      </Columns>
    </asp:GridView>
    <uc:datapager ID="GridViewPager" runat="server" />
  </div>
</asp:Content>
