<%@ Control Language="VB" AutoEventWireup="false" Inherits="UserControls_MeasurementBook" %>
<span id="lblSuccessMessage" runat="server"></span>
<span id="lblErrorMessage" runat="server"></span>
<asp:Label ID="lblTaskName" runat="server" />
<asp:TextBox ID="textTotalQty" runat="server" />
<asp:Label ID="lblTempTotal" runat="server" />
<asp:GridView ID="gvDocument" runat="server" AutoGenerateColumns="false">
  <Columns>
    <asp:BoundField DataField="TaskMB_Id" />
    <asp:TemplateField HeaderText="Description"><ItemTemplate><asp:TextBox ID="textDescription" runat="server" Text='<%# Eval("Description") %>' /></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="No."><ItemTemplate><asp:TextBox ID="textNumber" runat="server" Text='<%# Eval("Number") %>' /></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="Length"><ItemTemplate><asp:TextBox ID="textLength" runat="server" Text='<%# Eval("Length") %>' /></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="Breadth"><ItemTemplate><asp:TextBox ID="textBreadth" runat="server" Text='<%# Eval("Breadth") %>' /></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="Depth"><ItemTemplate><asp:TextBox ID="textDepth" runat="server" Text='<%# Eval("Depth") %>' /></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="Qty"><ItemTemplate><asp:TextBox ID="textQty" runat="server" Text='<%# Eval("Qty") %>' /><asp:HiddenField ID="hdQty" runat="server" Value='<%# Eval("Qty") %>' /></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="Remark"><ItemTemplate><asp:TextBox ID="textRemark" runat="server" Text='<%# Eval("Remark") %>' /></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="Chainage from"><ItemTemplate><asp:TextBox ID="txtChainageFrom" runat="server" Text='<%# Eval("Chainage_From") %>' /></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="Chainage to"><ItemTemplate><asp:TextBox ID="txtChainageTo" runat="server" Text='<%# Eval("Chainage_To") %>' /></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="Side"><ItemTemplate><asp:DropDownList ID="ddlSide" runat="server" /><asp:HiddenField ID="hdSide" runat="server" Value='<%# Eval("Road_Side") %>' /></ItemTemplate></asp:TemplateField>
    <asp:TemplateField><ItemTemplate><asp:CheckBox ID="cbSelect" runat="server" /></ItemTemplate></asp:TemplateField>
  </Columns>
</asp:GridView>
<asp:Button ID="imgbtnSave" runat="server" Text="Save" />
<asp:Button ID="imgbtnRemove" runat="server" Text="Remove" />
<asp:Button ID="imgbtnclose" runat="server" Text="Close" />
<asp:GridView ID="gvMBSteel" runat="server" AutoGenerateColumns="false">
  <Columns>
    <asp:BoundField DataField="TaskMB_Id" />
    <asp:TemplateField HeaderText="Description"><ItemTemplate><asp:TextBox ID="textDescription" runat="server" Text='<%# Eval("Description") %>' /><input type="hidden" class="mbid" value='<%# Eval("TaskMB_Id") %>' /></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="Material"><ItemTemplate><asp:DropDownList ID="ddlMaterial" runat="server" /><asp:HiddenField ID="hdMaterialId" runat="server" Value='<%# Eval("Material_Id") %>' /><asp:HiddenField ID="hdDiaofrod" runat="server" Value='<%# Eval("Number") %>' /></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="Dia"><ItemTemplate><asp:TextBox ID="textNumber" runat="server" Text='<%# Eval("Number") %>' /></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="Length"><ItemTemplate><asp:TextBox ID="textLength" runat="server" Text='<%# Eval("Length") %>' /></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="Breadth"><ItemTemplate><asp:TextBox ID="textBreadth" runat="server" Text='<%# Eval("Breadth") %>' /></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="Depth"><ItemTemplate><asp:TextBox ID="textDepth" runat="server" Text='<%# Eval("Depth") %>' /></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="Qty"><ItemTemplate><asp:TextBox ID="textQty" runat="server" Text='<%# Eval("Qty") %>' /><asp:HiddenField ID="hdQty" runat="server" Value='<%# Eval("Qty") %>' /></ItemTemplate></asp:TemplateField>
  </Columns>
</asp:GridView>
<asp:Label ID="lbltotalwtinMT" runat="server" />
<asp:Button ID="btnSave_MBSteel" runat="server" Text="Save" />
<asp:Button ID="btnReomve_MBSteel" runat="server" Text="Remove" />
<asp:Button ID="btnClose_MBSteel" runat="server" Text="Close" />
<asp:Button ID="btnPrint_MBSteel" runat="server" Text="Print" OnClientClick="printSteel()" />
<span id="btnPrintMbClick" runat="server"></span>
<asp:HiddenField ID="hdTotalQty" runat="server" />
<asp:HiddenField ID="hdMode" runat="server" />
<asp:HiddenField ID="HdDocType" runat="server" />
<asp:HiddenField ID="HdDocReferenceID" runat="server" />
<asp:HiddenField ID="hdDocTypeID" runat="server" />
<asp:HiddenField ID="hdIsFirstRecord" runat="server" />
<asp:HiddenField ID="hdGridRowCount" runat="server" />
<asp:HiddenField ID="hdMBType" runat="server" />
<asp:HiddenField ID="hdAllTaskMB_Id" runat="server" />
<asp:HiddenField ID="ismbsuccess" runat="server" />
<asp:HiddenField ID="ismbsteelsuccess" runat="server" />
<script type="text/javascript">
  // A measurement row's quantity is number x length x breadth x depth (three decimals, as stored), summed into the total; a steel row takes its rod
  // diameter and unit weight from the chosen material (MeasurementBook.asmx), its quantity being length x breadth x depth x unit weight.
  function mbField(row, strName) { return row.querySelector('[id*="_' + strName + '"]'); }
  function mbValue(row, strName) { return parseFloat(mbField(row, strName).value) || 0; }
  function mbRows(strGrid) { return Array.prototype.filter.call(document.getElementById(strGrid).rows, function (row) { return mbField(row, 'textLength'); }); }
  function measure() {
    var decTotal = 0;
    mbRows('<%= gvDocument.ClientID %>').forEach(function (row) {
      var decQty = mbValue(row, 'textNumber') * mbValue(row, 'textLength') * mbValue(row, 'textBreadth') * mbValue(row, 'textDepth');
      mbField(row, 'textQty').value = mbField(row, 'hdQty').value = decQty.toFixed(3);
      decTotal += decQty;
    });
    document.getElementById('<%= textTotalQty.ClientID %>').value = document.getElementById('<%= hdTotalQty.ClientID %>').value = decTotal.toFixed(3);
  }
  function weighSteel(row) {
    mbField(row, 'textQty').value = mbField(row, 'hdQty').value = (mbValue(row, 'textLength') * mbValue(row, 'textBreadth') * mbValue(row, 'textDepth') * (row.unitWeight || 0)).toFixed(3);
  }
  function loadSteel(row) {
    var request = new XMLHttpRequest();
    request.open('POST', '<%= ResolveUrl("~/MeasurementBook.asmx/GetMBSteelData") %>');
    request.setRequestHeader('Content-Type', 'application/json; charset=utf-8');
    request.onload = function () {
      var steel = JSON.parse(JSON.parse(request.responseText).d).SteelData[0] || { Dia_Of_Rod: 0, Unit_Weight: 0 };
      mbField(row, 'textNumber').value = mbField(row, 'hdDiaofrod').value = steel.Dia_Of_Rod;
      row.unitWeight = steel.Unit_Weight;
      weighSteel(row);
    };
    request.send(JSON.stringify({ MaterialId: +mbField(row, 'ddlMaterial').value }));
  }
  function printSteel() {
    var arrIds = [];
    Array.prototype.forEach.call(document.querySelectorAll('#<%= gvMBSteel.ClientID %> .mbid'), function (input) { if (input.value) arrIds.push(input.value); });
    document.getElementById('<%= hdAllTaskMB_Id.ClientID %>').value = arrIds.join(',') + ',';
  }
  document.getElementById('<%= gvDocument.ClientID %>').addEventListener('input', measure);
  mbRows('<%= gvMBSteel.ClientID %>').forEach(function (row) {
    mbField(row, 'ddlMaterial').addEventListener('change', function () { loadSteel(row); });
    row.addEventListener('input', function () { weighSteel(row); });
    if (mbField(row, 'ddlMaterial').value != '0') loadSteel(row);
  });
</script>
