<%@ WebService Language="VB" Class="AdminToolSpace.MeasurementBook" %>
