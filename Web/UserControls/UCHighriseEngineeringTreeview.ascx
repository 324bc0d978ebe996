<%@ Control Language="VB" Inherits="UCHighriseEngineeringTreeview" %>
<%@ Register Assembly="HighriseTreeView" Namespace="HighriseTreeView" TagPrefix="hr" %>
<hr:HighriseTreeview ID="tvHighriseEngineering" runat="server" PathSeparator="/" TreeNodeSelectActionMode_Select="true" PopulateNodesFromClient="false" />
<asp:Label ID="lblTVMessage" runat="server" />
