<%@ WebService Language="VB" Class="AdminToolSpace.AutoCompleteService" %>
