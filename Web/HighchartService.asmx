<%@ WebService Language="VB" Class="AdminToolSpace.HighchartService" %>
