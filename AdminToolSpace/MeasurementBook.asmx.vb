' Exposes measurement-book lookups as ASMX web methods that script can call. Each method asks
' MeasurementBookBL for a DataTable and returns it serialized to JSON with Json.NET.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Web.Script.Services
Imports System
Imports System.Data
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports Newtonsoft.Json
Imports BusinessLogicLayer


<System.Web.Services.WebService(Namespace:="http://tempuri.org/")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<System.Web.Script.Services.ScriptService()> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class MeasurementBook
    Inherits System.Web.Services.WebService

    <WebMethod()> _
    Public Function HelloWorld() As String
        Return "Hello World"
    End Function

    <WebMethod()> _
    Public Function GetSideName()
        Try
            Dim dt As DataTable
            Dim mb As New MeasurementBookBL()
            dt = mb.GetSide()
            Dim json As String = JsonConvert.SerializeObject(dt)
            Return json
        Catch ex As ApplicationException
            Return ex.Message
        End Try
    End Function

    <WebMethod()> _
    Public Function GetMBSteelData(ByVal MaterialId As Integer)
        Try
            Dim dt_MBSteelData As DataTable
            Dim obj_measure_bl As New BusinessLogicLayer.MeasurementBookBL
            dt_MBSteelData = obj_measure_bl.GetMBSteelData(MaterialId)
            Dim ds As New DataSet
            ' Wrapping the table in a DataSet makes the JSON an object with a SteelData key
            ' holding the rows. A table that already belongs to one DataSet cannot be added to
            ' another, and adding a copy avoids that.
            dt_MBSteelData.TableName = "SteelData"
            ds.Tables.Add(dt_MBSteelData.Copy)
            Dim json As String = JsonConvert.SerializeObject(ds)
            Return json
        Catch ex As ApplicationException
            Return ex.Message
        End Try
    End Function

End Class
