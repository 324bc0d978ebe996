<%@ WebService Language="VB" Class="AdminToolSpace.CommonService" %>
