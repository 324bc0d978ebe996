<%@ Control Language="VB" AutoEventWireup="false" Inherits="UserControls_SearchPopup" %>
<asp:Panel ID="pnlSearchPopup" runat="server">
  <span data-url="<%: ResolveUrl(AutoCompleteExtenderSearchList.ServicePath) & "/" & AutoCompleteExtenderSearchList.ServiceMethod %>" data-key="<%: AutoCompleteExtenderSearchList.ContextKey %>" style="position:relative">
    <asp:TextBox ID="txtSearch" runat="server" AutoPostBack="true" autocomplete="off" />
    <span style="position:absolute;left:0;top:100%;z-index:1000;background:#fff"></span>
  </span>
  <ajaxToolkit:AutoCompleteExtender ID="AutoCompleteExtenderSearchList" runat="server" TargetControlID="txtSearch" ServicePath="~/AutoCompleteService.asmx" MinimumPrefixLength="1" />
  <ajaxToolkit:TextBoxWatermarkExtender ID="wtProject" runat="server" TargetControlID="txtSearch" WatermarkText="Search" />
  <asp:ImageButton ID="imgSearch" runat="server" AlternateText="Search" />
  <asp:LinkButton ID="BtnClose" runat="server" Text="Close" />
  <span id="lblMessage" runat="server"></span>
  <div id="divSearch" runat="server" visible="false">
    <asp:GridView ID="gvSearch" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="10">
      <Columns>
        <asp:TemplateField>
          <ItemTemplate>
            <asp:Button ID="btnGridName" runat="server" OnClick="btnGridName_Click" CommandArgument='<%# Container.DataItem(0) %>' Text='<%# Container.DataItem(1) %>' />
          </ItemTemplate>
        </asp:TemplateField>
      </Columns>
    </asp:GridView>
  </div>
</asp:Panel>
<asp:HiddenField ID="hdSelectedText" runat="server" />
<asp:HiddenField ID="hdSelectedValue" runat="server" Value="0" />
<asp:HiddenField ID="hdSelectedItemValue1" runat="server" />
<asp:HiddenField ID="hdSelectedItemValue2" runat="server" />
<asp:HiddenField ID="hdProjNo" runat="server" />
<asp:HiddenField ID="hdTaskType" runat="server" />
<script type="text/javascript">
  // The auto-complete list, over the panel: the configured service offers items for the typed text (a reply for text the box
  // no longer holds is dropped); a pick fills the hidden value and posts the text.
  if (!window.searchPopupList) {
    window.searchPopupList = true;
    document.addEventListener('input', function (e) {
      var box = e.target, url = box.parentNode.getAttribute && box.parentNode.getAttribute('data-url'), x = new XMLHttpRequest(), prefix = box.value;
      if (!url || prefix.length < 1) return;
      x.open('POST', url);
      x.setRequestHeader('Content-Type', 'application/json');
      x.onload = function () {
        var list = box.nextElementSibling, d = JSON.parse(x.responseText).d;
        if (box.value !== prefix) return;
        list.innerHTML = '';
        for (var i = 0; d && d.map && i < d.length; i++) {
          var item = JSON.parse(d[i]), a = document.createElement('a');
          a.href = '#';
          a.textContent = item.First;
          a.setAttribute('data-value', item.Second);
          a.onmousedown = function (ev) {
            ev.preventDefault();
            box.value = this.textContent;
            document.getElementById(box.id.replace(/txtSearch$/, 'hdSelectedText')).value = this.textContent;
            document.getElementById(box.id.replace(/txtSearch$/, 'hdSelectedValue')).value = this.getAttribute('data-value');
            __doPostBack(box.name, '');
          };
          list.appendChild(a);
          list.appendChild(document.createElement('br'));
        }
      };
      x.send(JSON.stringify({ prefixText: prefix, count: 10, contextKey: box.parentNode.getAttribute('data-key') }));
    });
  }
</script>
