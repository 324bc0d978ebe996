<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MainMaster.master" Inherits="QC_SpotList" EnableEventValidation="false" %>
<asp:Content ID="Content1" ContentPlaceHolderID="contentMain" runat="server">
  <h2>Spot list</h2>
  <div id="lblSuccessMessage" runat="server" style="display:none"></div>
  <div id="lblErrorMessage" runat="server" style="display:none"></div>
  <div id="midSection" runat="server">
    <input type="button" value="New spot list" onclick="newList()" />
    <table id="tblSpotList"></table>
  </div>
  <div id="rightSection" runat="server">
    <b id="lblListName"></b>
    <table id="tblSpotItems"></table>
    <asp:DropDownList ID="ddlCategoryName" runat="server" onchange="showPage(1)" />
    <table id="tblNotLinked"></table>
    <input type="button" value="&lt;" onclick="showPage(+el('hdPageNo').value - 1)" /> <span id="lblPage"></span>
    <input type="button" value="&gt;" onclick="showPage(+el('hdPageNo').value + 1)" />
    <input type="button" value="Add to list" onclick="addItems()" />
  </div>
  <div id="addEditSection" runat="server" style="display:none">
    <asp:TextBox ID="txtSpotListName" runat="server" />
    <asp:RequiredFieldValidator ID="rFQcItemName" runat="server" ControlToValidate="txtSpotListName" ErrorMessage="Please enter spot list name" ValidationGroup="Save" />
    <asp:TextBox ID="txtDesc" runat="server" TextMode="MultiLine" />
    <asp:Button ID="btnSave" runat="server" Text="Save" ValidationGroup="Save" />
  </div>
  <asp:HiddenField ID="hdInsertUpdate" runat="server" Value="0" />
  <asp:HiddenField ID="hdSpotListId" runat="server" Value="0" />
  <asp:HiddenField ID="hdSpotItemId" runat="server" Value="0" />
  <asp:HiddenField ID="hdPageNo" runat="server" Value="1" />
  <script type="text/javascript">
    function MsgBox(type, msg) { alert(msg); }
    function el(strId) { return document.getElementById('ctl00_contentMain_' + strId) || document.getElementById(strId); }
    function text(value) { return String(value == null ? '' : value).replace(/&/g, '&amp;').replace(/</g, '&lt;'); }
    function showForm(blnForm) {
      el('midSection').style.display = el('rightSection').style.display = blnForm ? 'none' : 'block';
      el('addEditSection').style.display = blnForm ? 'block' : 'none';
    }
    function loadLists() {
      PageMethods.GetAllSpotList(function (json) {
        var rows = JSON.parse(json), strHtml = '';
        for (var i = 0; i < rows.length; i++)
          strHtml += '<tr><td>' + text(rows[i].Spot_Name) + '</td><td>' + text(rows[i].Spot_Description) + '</td><td>' + rows[i].Item_Count + '</td><td>' +
            '<input type="button" value="Edit" onclick="editList(' + rows[i].SpotList_Id + ')" /> <input type="button" value="Items" onclick="showItems(' + rows[i].SpotList_Id + ')" /></td></tr>';
        el('tblSpotList').innerHTML = strHtml;
      });
    }
    function newList() {
      el('hdInsertUpdate').value = '0';
      el('txtSpotListName').value = el('txtDesc').value = '';
      showForm(true);
    }
    function editList(intList) {
      PageMethods.GetSpotListBySpotListId(intList, function (json) {
        var row = JSON.parse(json)[0];
        el('hdInsertUpdate').value = '1';
        el('hdSpotListId').value = intList;
        el('txtSpotListName').value = row.Spot_Name;
        el('txtDesc').value = row.Spot_Description || '';
        showForm(true);
      });
    }
    function showItems(intList) {
      el('hdSpotListId').value = intList;
      PageMethods.GetSpotItemBySpotList(intList, function (json) {
        var rows = JSON.parse(json), strHtml = '';
        for (var i = 0; i < rows.length; i++)
          strHtml += '<tr><td>' + text(rows[i].Spot_Name) + '</td><td><input type="button" value="Remove" onclick="removeItem(' + rows[i].Spot_Id + ')" /></td></tr>';
        el('tblSpotItems').innerHTML = strHtml;
      });
      showPage(1);
    }
    // The category's spot items not in the list, ten to a page.
    function showPage(intPage) {
      if (intPage < 1 || el('hdSpotListId').value == '0') return;
      PageMethods.GetNotLinkSpotItem(+el('hdSpotListId').value, +el('ddlCategoryName').value, String(intPage), '10', function (json) {
        var result = JSON.parse(json), rows = result.lstSpotItemList, strHtml = '';
        if (intPage > 1 && rows.length == 0) return;
        el('hdPageNo').value = intPage;
        for (var i = 0; i < rows.length; i++)
          strHtml += '<tr><td><input type="checkbox" name="chkSpot" value="' + rows[i].Spot_Id + '" /></td><td>' + text(rows[i].Spot_Name) + '</td></tr>';
        el('tblNotLinked').innerHTML = strHtml;
        el('lblPage').innerHTML = intPage + ' / ' + Math.max(1, Math.ceil(result.RecordCount / 10));
      });
    }
    function answered(json) {
      var result = JSON.parse(json);
      if (result.Result != 'Success') MsgBox('error', result.ErrorDesc);
      showItems(+el('hdSpotListId').value);
      loadLists();
    }
    function addItems() {
      var arrItems = [], arrBoxes = document.getElementsByName('chkSpot');
      for (var i = 0; i < arrBoxes.length; i++)
        if (arrBoxes[i].checked) arrItems.push({ SpotList_Id: +el('hdSpotListId').value, Spot_Id: +arrBoxes[i].value, Status: 0 });
      PageMethods.AddItemInSpotList({ lstSpotItemList: arrItems }, answered);
    }
    function removeItem(intSpot) {
      PageMethods.RemoveItemFromSpotList(el('hdSpotListId').value, String(intSpot), answered);
    }
    PageMethods.GetSpotCategoryByCatId(1, function (json) {
      var list = el('ddlCategoryName'), rows = JSON.parse(json);
      list.options.length = 0;
      for (var i = 0; i < rows.length; i++) list.options.add(new Option(rows[i].Category_Name, rows[i].SpotCat_Id));
    });
    loadLists();
  </script>
</asp:Content>
