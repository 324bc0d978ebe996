<%@ Control Language="VB" AutoEventWireup="false" Inherits="UserControls_FileAttachment" %>
<div id="div5" runat="server">
  <span id="lblErrorPopupMsg" runat="server"></span>
  <asp:TextBox ID="txtDocRemark" runat="server" />
  <asp:HiddenField ID="hdfServicePath" runat="server" />
  <asp:HiddenField ID="hdDev" runat="server" />
</div>
<script type="text/javascript">
  function openAttachment(ref, docType, docTypeId) {
    window.open('<%= ResolveUrl("~/uploaddoc.aspx") %>?DocRefID=' + encodeURIComponent(ref) + '&DocType=' + encodeURIComponent(docType) + '&DocTypeId=' + docTypeId, 'uploaddoc', 'width=700,height=500,scrollbars=yes');
    return false;
  }
</script>
