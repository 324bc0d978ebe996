<%@ WebService Language="VB" Class="MAt_EditDetails" %>
