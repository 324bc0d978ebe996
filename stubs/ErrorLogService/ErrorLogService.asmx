<%@ WebService Language="VB" Class="ErrorLogService" %>
