Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Collections.Generic
Imports System.Web.Script.Services
Imports AjaxControlToolkit

''' <summary>
''' Summary Service description for AutoCompleteService
''' </summary>
<System.Web.Services.WebService(Namespace:="http://tempuri.org/")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<ScriptService()> _
Public Class AutoCompleteService
    Inherits System.Web.Services.WebService


    <WebMethod()> _
    Public Function HelloWorld() As String
        Return "Hello World"
    End Function

    ''' <summary>
    ''' Signature matches what the AjaxControlToolkit AutoCompleteExtender calls when it has a
    ''' context key. The suggestions are whatever rows the data service returns for prefixText and
    ''' contextKey, and count is not passed on.
    ''' </summary>
    <WebMethod()> _
    Public Function GetMaterialList(prefixText As String, count As Integer, contextKey As String) As String()
        Dim objDataService As New DataServiceProxy.DataService()
        Dim dsList As New DataSet
        ' The empty DataSet from the line above is replaced by the service result, which GetList
        ' may receive as Nothing.
        dsList = objDataService.GetMaterialList(prefixText, contextKey)
        Return GetList(dsList)
    End Function

    <WebMethod()> _
    Public Function GetLabourList(prefixText As String, count As Integer, contextKey As String) As String()
        Dim objDataService As New DataServiceProxy.DataService()
        Dim dsList As New DataSet
        dsList = objDataService.GetLabourList(prefixText, contextKey)
        Return GetList(dsList)
    End Function

    <WebMethod()> _
    Public Function GetEquipmentList(prefixText As String, count As Integer, contextKey As String) As String()
        Dim objDataService As New DataServiceProxy.DataService()
        Dim dsList As New DataSet
        dsList = objDataService.GetEquipmentList(prefixText, contextKey)
        Return GetList(dsList)
    End Function

    <WebMethod()> _
    Public Function GetTaskList(prefixText As String, count As Integer, contextKey As String) As String()
        Dim objDataService As New DataServiceProxy.DataService()
        Dim dsList As New DataSet
        dsList = objDataService.GetTaskList(prefixText, contextKey)
        Return GetList(dsList)
    End Function
    ''' <summary>
    ''' Turns the first table into extender item strings, using column 1 as the shown text and
    ''' column 0 as the value. A row ("17", "Cement") gives the text "Cement" with the value "17". A
    ''' missing DataSet, or one with no tables, returns Nothing, while a table with no rows returns
    ''' an empty array.
    ''' </summary>
    Private Function GetList(ByVal ds As DataSet) As String()
        If Not (IsNothing(ds)) Then
            If ds.Tables.Count > 0 Then
                Dim dt As DataTable = ds.Tables(0)
                Dim dv As DataView = dt.DefaultView
                Dim items As New List(Of String)
                Dim item As String = String.Empty
                ' Rows are read through the table's default view, so any sort or filter set on it
                ' by the data service decides which rows appear and in what order.
                For i As Integer = 0 To dv.ToTable().Rows.Count - 1
                    item = AjaxControlToolkit.AutoCompleteExtender.CreateAutoCompleteItem(dv.ToTable().Rows(i).Item(1).ToString(), dv.ToTable().Rows(i).Item(0).ToString())
                    items.Add(item)
                Next

                Return items.ToArray()
            End If
        End If
        Return Nothing

    End Function
End Class
