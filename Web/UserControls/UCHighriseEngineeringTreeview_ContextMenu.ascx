<%@ Control Language="VB" AutoEventWireup="false" Inherits="UserControls_UCHighriseEngineeringTreeview_ContextMenu" %>
<%@ Register Assembly="HighriseTreeView" Namespace="HighriseTreeView" TagPrefix="hr" %>
<hr:HighriseTreeview ID="tvHighriseEngineering" runat="server" PathSeparator="/" PopulateNodesFromClient="false" />
<asp:Label ID="lblTVMessage" runat="server" />
