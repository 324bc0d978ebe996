<%@ WebService Language="VB" Class="AdminToolSpace.TaxSchemeService" %>
