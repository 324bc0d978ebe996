<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="Master_Library_LibraryManager_" %>
<%@ Register Src="~/UserControls/Pager.ascx" TagPrefix="uc" TagName="Pager" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <h2>Library manager</h2>
  <input type="hidden" id="hdMode" runat="server" />
  <asp:UpdatePanel ID="UpdatePanel1" runat="server">
    <ContentTemplate>
      <span id="lblMessage" runat="server"></span>
      <asp:GridView ID="gvLibraryManager" runat="server" AutoGenerateColumns="false" ShowFooter="true" CssClass="gridview_style">
        <Columns>
          <asp:TemplateField HeaderText="No">
            <ItemTemplate><asp:Label ID="lblId" runat="server" Text='<%# Eval("Lib_No") %>' /></ItemTemplate>
            <EditItemTemplate><asp:Label ID="lblId" runat="server" Text='<%# Eval("Lib_No") %>' /></EditItemTemplate>
          </asp:TemplateField>
          <asp:TemplateField HeaderText="Library">
            <ItemTemplate><asp:Label ID="lblName" runat="server" Text='<%# Eval("Lib_Name") %>' /></ItemTemplate>
            <EditItemTemplate><asp:TextBox ID="txtName" runat="server" Text='<%# Eval("Lib_Name") %>' /></EditItemTemplate>
            <FooterTemplate><asp:TextBox ID="txtNewName" runat="server" /></FooterTemplate>
          </asp:TemplateField>
          <asp:TemplateField>
            <ItemTemplate>
              <asp:LinkButton ID="lnkEdit" runat="server" CommandName="Edit" Text="Edit" />
              <asp:LinkButton ID="lnkDelete" runat="server" CommandName="Delete" Text="Delete" />
            </ItemTemplate>
            <EditItemTemplate>
              <asp:LinkButton ID="lnkUpdate" runat="server" CommandName="Update" Text="Update" />
              <asp:LinkButton ID="lnkCancel" runat="server" CommandName="Cancel" Text="Cancel" />
            </EditItemTemplate>
            <FooterTemplate><asp:LinkButton ID="lnkSave" runat="server" CommandName="Save" Text="Save" /></FooterTemplate>
          </asp:TemplateField>
        </Columns>
      </asp:GridView>
      <uc:Pager ID="GridViewPager1" runat="server" />
    </ContentTemplate>
  </asp:UpdatePanel>
  <ajaxToolkit:TabContainer ID="TabContainer1" runat="server">
    <ajaxToolkit:TabPanel ID="tbpnlCopyLibtary" runat="server" HeaderText="Copy / add library">
      <ContentTemplate>
        <asp:Panel ID="Panel1" runat="server">
          <span id="lblMessagepnlCopy" runat="server"></span>
          <asp:RadioButtonList ID="RadioButtonList1" runat="server" AutoPostBack="true" RepeatDirection="Horizontal">
            <asp:ListItem Value="0" Text="Copy library" Selected="True" />
            <asp:ListItem Value="1" Text="Add library" />
          </asp:RadioButtonList>
          <asp:Panel ID="Copypnl" runat="server">
            <asp:DropDownList ID="ddlLibrary" runat="server" AppendDataBoundItems="true" />
            <asp:TextBox ID="txtNewLibrary" runat="server" />
            <asp:Button ID="btnCopy" runat="server" Text="Copy" />
          </asp:Panel>
          <asp:Panel ID="Addpnl" runat="server" Visible="false">
            <asp:TextBox ID="txtAddNewLibrary" runat="server" />
            <asp:Button ID="btnAdd" runat="server" Text="Add" />
          </asp:Panel>
        </asp:Panel>
      </ContentTemplate>
    </ajaxToolkit:TabPanel>
  </ajaxToolkit:TabContainer>
  <script type="text/javascript">function swal(o) { alert(o.text); }</script>
</asp:Content>
