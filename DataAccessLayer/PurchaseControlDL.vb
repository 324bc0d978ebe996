Imports System.Data
Imports System.Data.SqlClient

''' <summary>
''' Reads and writes purchase-control data. The reads take named arguments, while the two writes
''' take a positional ArrayList that ListParams turns into parameters.
''' </summary>
Public Class PurchaseControlDL
    ''' <summary>
    ''' Shared by every method, including the two writes that build their parameters through
    ''' ListParams.
    ''' </summary>
    Private objSQLHelper As New SQLHelper

    Public Function GetStoreType() As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_PurchaseControl_GetStoreType")
    End Function

    ''' <summary>
    ''' ProjNo is a String here, unlike the Integer project numbers in the other data classes, and
    ''' it is forwarded as it is.
    ''' </summary>
    Public Function GetMaterialPurchaseControl(ByVal ProjNo As String, ByVal intMaterialNo As Integer, ByVal intpageindex As Integer, ByVal intpagesize As Integer) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_PurchaseControl_GetMaterialPurchaseControl", SQLHelper.Param("@ProjNo", ProjNo), SQLHelper.Param("@MaterialNo", intMaterialNo),
                                           SQLHelper.Param("@PageIndex", intpageindex), SQLHelper.Param("@PageSize", intpagesize))
    End Function

    Public Function GetMaterialGroupPurchaseControl(ByVal ProjNo As String, ByVal Tree_Id As String, ByVal intpageindex As Integer, ByVal intpagesize As Integer, ByVal GUID As Integer) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_PurchaseControl_GetMaterialGroupPurchaseControl", SQLHelper.Param("@ProjNo", ProjNo), SQLHelper.Param("@TreeId", Tree_Id),
                                           SQLHelper.Param("@PageIndex", intpageindex), SQLHelper.Param("@PageSize", intpagesize), SQLHelper.Param("@GUID", GUID))
    End Function

    Public Function GetLabourPurchaseControl(ByVal ProjNo As String, ByVal intLabourNo As Integer, ByVal intpageindex As Integer, ByVal intpagesize As Integer) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_PurchaseControl_GetLabourPurchaseControl", SQLHelper.Param("@ProjNo", ProjNo), SQLHelper.Param("@LabourNo", intLabourNo),
                                           SQLHelper.Param("@PageIndex", intpageindex), SQLHelper.Param("@PageSize", intpagesize))
    End Function

    Public Function GetLabourGroupPurchaseControl(ByVal ProjNo As String, ByVal Tree_Id As String, ByVal intpageindex As Integer, ByVal intpagesize As Integer, ByVal GUID As Integer) As DataSet
        Return objSQLHelper.ExecuteDataset("SP_Web_PurchaseControl_GetLabourGroupPurchaseControl", SQLHelper.Param("@ProjNo", ProjNo), SQLHelper.Param("@TreeId", Tree_Id),
                                           SQLHelper.Param("@PageIndex", intpageindex), SQLHelper.Param("@PageSize", intpagesize), SQLHelper.Param("@GUID", GUID))
    End Function

    Public Function InsertUpdateLabourControl(ByVal arrList As ArrayList) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_PurchaseControl_InsertUpdateLabourControl", ListParams(arrList, "@LabourNo", "@ProjNo", "@Value2", "@Value3", "@Value4", "@PriceIncludingTax",
                                           "@UserName", "@CompName", "@EntryDate", "@Rate", "@TaxSchemeId", "@TaxAmount"))
    End Function

    Public Function InsertUpdatePurchaseControl(ByVal arrList As ArrayList) As Integer
        Return objSQLHelper.ExecuteInteger("SP_Web_PurchaseControl_InsertUpdatePurchaseControl", ListParams(arrList, "@NodeMaterialNo", "@LibNo", "@MaterialNo", "@ProjNo", "@Value4",
                                           "@Value5", "@Value6", "@Value7", "@Value8", "@Value9", "@Value10", "@Value11", "@UserName", "@CompName", "@EntryDate", "@Value15", "@PriceIncludingTax",
                                           "@Value17", "@Value18", "@Value19", "@Value20", "@Value21", "@Value22", "@Rate", "@TaxSchemeId", "@TaxAmount"))
    End Function

    Public Function GetProjectList(ByVal LibNo As Integer, ByVal RoleId As String, ByVal UserId As String, ByVal GUID As Integer) As DataTable
        Return objSQLHelper.ExecuteDataTable("SP_Web_PurchaseControl_GetProjectList", SQLHelper.Param("@LibNo", LibNo), SQLHelper.Param("@RoleId", RoleId), SQLHelper.Param("@UserId", UserId),
                                             SQLHelper.Param("@GUID", GUID))
    End Function

    ' One parameter per ArrayList item, in order.
    Private Function ListParams(ByVal arrList As ArrayList, ByVal ParamArray arrNames() As String) As SqlParameter()
        ' The array is sized by the names, not by the list: a VB upper bound of Length - 1 gives
        ' exactly one slot per name, and any extra list items are ignored.
        Dim arrParameters(arrNames.Length - 1) As SqlParameter
        For intIndex As Integer = 0 To arrNames.Length - 1
            ' Pairs name i with item i. A list shorter than the names makes the ArrayList indexer
            ' throw ArgumentOutOfRangeException before any command runs. Items go in as whatever
            ' objects the caller stored, and nothing here converts them.
            arrParameters(intIndex) = SQLHelper.Param(arrNames(intIndex), arrList(intIndex))
        Next
        Return arrParameters
    End Function
End Class
