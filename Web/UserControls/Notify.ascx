<%@ Control Language="VB" Inherits="UserControls_Notify" %>
