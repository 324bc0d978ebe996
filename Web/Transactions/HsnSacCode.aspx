<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="Transactions_HsnSacCode" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <h2>HSN / SAC codes</h2>
  <span id="lblMessage" runat="server"></span>
  <asp:DropDownList ID="ddlNewHSNSACType" runat="server">
    <asp:ListItem Value="1" Text="HSN" />
    <asp:ListItem Value="2" Text="SAC" />
  </asp:DropDownList>
  <asp:TextBox ID="txtNewHSNSACCode" runat="server" />
  <asp:TextBox ID="txtNewDescription" runat="server" />
  <asp:Button ID="btnAdd" runat="server" Text="Add" UseSubmitBehavior="false" OnClientClick="saveHsnSacCode(); return false;" />
  <asp:GridView ID="gvHSNSACCode" runat="server" AutoGenerateColumns="false">
    <Columns>
      <asp:BoundField DataField="Code" HeaderText="Code" />
      <asp:BoundField DataField="Description" HeaderText="Description" />
      <asp:BoundField DataField="Code_Type" HeaderText="Type" />
    </Columns>
  </asp:GridView>
  <script type="text/javascript">
    var hsnMode = 1, hsnPrevCode = 0;
    function el(id) { return document.getElementById(id); }
    function loadHsnSacCodes() {
      PageMethods.GetHsnSacCode(function (xml) {
        var grid = el('<%= gvHSNSACCode.ClientID %>'), rows = new DOMParser().parseFromString(xml, 'text/xml').getElementsByTagName('Table');
        var body = grid.rows[1].parentNode, template = grid.rows[1];
        while (grid.rows.length > 2) body.removeChild(grid.rows[2]);
        for (var i = 0; i < rows.length; i++) {
          var row = i == 0 ? template : template.cloneNode(true), values = ['Code', 'Description', 'Code_Type'];
          for (var c = 0; c < 3; c++) { var v = rows[i].getElementsByTagName(values[c])[0]; row.cells[c].textContent = v ? v.textContent : ''; }
          row.onclick = function () { hsnMode = 2; hsnPrevCode = this.cells[0].textContent; el('<%= txtNewHSNSACCode.ClientID %>').value = hsnPrevCode;
            el('<%= txtNewDescription.ClientID %>').value = this.cells[1].textContent; el('<%= ddlNewHSNSACType.ClientID %>').value = this.cells[2].textContent; };
          if (i > 0) body.appendChild(row);
        }
      });
    }
    function saveHsnSacCode() {
      PageMethods.InsertUpdateHsnSacCode(el('<%= txtNewHSNSACCode.ClientID %>').value, el('<%= txtNewDescription.ClientID %>').value,
        el('<%= ddlNewHSNSACType.ClientID %>').value, hsnMode, hsnPrevCode, function (msg) {
          el('<%= lblMessage.ClientID %>').textContent = msg; hsnMode = 1; hsnPrevCode = 0; loadHsnSacCodes();
        }, function (err) { el('<%= lblMessage.ClientID %>').textContent = err.get_message(); });
    }
    window.onload = loadHsnSacCodes;
  </script>
</asp:Content>
